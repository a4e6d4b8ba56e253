Partial Public Class CANBusValue
    ''' <summary>
    ''' The ordinal of each member forms the public value key "PUBLIC" plus ordinal, so reordering
    ''' or inserting members changes every key. clsMain.GetItemCountForValueTypeEnum also counts
    ''' these members.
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
    End Enum

    Private Enum eLastCANBUSCommand
        lcNone = -1
        lcRead = 0
        lcWrite = 1
    End Enum


    ''' <summary>
    ''' Send*Request sets ToBeWritten or ToBeRead, Confirm* sets Confirmed, and reading a value
    ''' through its getters returns it to Ready. Transmitted is only set through the
    ''' ValueRequestState setter.
    ''' </summary>
    Enum eValueRequestState
        rsReady = 0
        rsToBeWritten
        rsToBeRead
        rsTransmitted
        rsConfirmed
    End Enum
End Class
