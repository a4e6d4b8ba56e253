' Declares the value kinds, CAN object indexes and request-state enums that the rest of
' CANBusValue uses.
Partial Public Class CANBusValue
    ''' <summary>
    ''' Members are numbered from 0 in order, and that number forms the public lookup key, so
    ''' vtCurrent is "PUBLIC4"; inserting a member renumbers the keys of every member after it.
    ''' </summary>
    Enum eValueType
        vtParameter_P
        vtParameter_I
        vtParameter_D
        vtRateLevel
        vtCurrent
        vtCurrentInit
        vtPowerLimit
        vtTempSetpoint
        vtCurrentReadInterval
        vtHardwareVersion
        vtSoftwareVersion
        vtBootLoaderVersion
        vtSaveParameter
        vtStartCalibration
        vtSensorType
        vtTempOffset
        vtFrequency
        vtPhase1Zones
        vtPhase2Zones
        vtPhase3Zones
        vtLeakageCurrent
        vtStartCurrentMeasurement
        vtDips
        vtDiagnosticStateMachine
        vtDiagnosticStart
        vtSinglePhaseOnly
        ' The TR4-CB1 driver's values.
        vtErrorCode
        vtZoneRuntimeStatusWord2
        vtZoneRuntimeStatusWord
        vtZoneCurrentTempValue
        vtOutputContact1
        vtOutputContact2
        vtOutputContact3
        vtZoneReferenceTempCeramic
        vtZoneTemperatureDifferential
        vtZoneMotorEngaged
        vtErrorReset
        vtZoneMode
        vtDeviceDiagnostics
        DeviceErrorReading
    End Enum

    ''' <summary>
    ''' The TR4-CB1 boards' objects: the CobID of DefineCANBusIdentifier, bytes 1-2 of a frame. The
    ''' versions are one object; the sub-index of GetReadCmd picks software 0, hardware 1, boot loader 3.
    ''' </summary>
    Enum eCANBusIdentifier
        ID_SOFTWARE_VERSION_REQUEST = &H2000
        ID_BOOT_LOADER_VERSION_REQUEST = ID_SOFTWARE_VERSION_REQUEST
        ID_HARDWARE_VERSION_REQUEST = ID_SOFTWARE_VERSION_REQUEST
        ID_ERROR_ACTUAL_TEMPERATURE = &H2001
        ID_ERROR_REFERENCE_TEMP = &H2002
        ID_ERROR_CURRENT_TEMPERATURE = &H2003
        ID_ERROR_LOAD = &H2004
        ID_ERROR_SWITCH_ON_LIMIT_EXCEEDED = &H2005
        ID_ACTIONREQUEST = &H2006
        ID_MOTOR_OFF_TEMPERATURE = &H2007
        ID_MOTOR_ON_TEMPERATURE = &H2008
        ID_MOTOR_RELAY = &H2009
        ID_ZONE_SENSOR_TYPE = &H200A
        ID_RESET_ERROR = &H200B
        ID_SCAN_NODE = &H200C
    End Enum

    ''' <summary>
    ''' Marker of the last queued request; it stays lcNone until the first SendReadRequest or
    ''' SendWriteRequest, and in that case a timed-out request falls back to rsReady.
    ''' </summary>
    Private Enum eLastCANBUSCommand
        lcNone = -1
        lcRead = 0
        lcWrite = 1
    End Enum


    ''' <summary>
    ''' A request normally moves from rsReady to rsToBeRead or rsToBeWritten, then to rsTransmitted
    ''' through the property setter, then to rsConfirmed on ConfirmRead or ConfirmWrite, and back to
    ''' rsReady when the value is read.
    ''' </summary>
    Enum eValueRequestState
        rsReady = 0
        rsToBeWritten
        rsToBeRead
        rsTransmitted
        rsConfirmed
    End Enum
End Class
