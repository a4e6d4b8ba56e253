' Collects one channel's pressure samples for the running cycle, keeps the two latest finished
' curves as history, and checks each new sample against upper and lower bound curves derived from
' a reference curve. A parent DMSData supplies the entry limit, timing tolerance and bad-count
' window, and it is told once per cycle when a curve leaves the bounds. Curve lists are guarded by
' m_MyLock, and readers get copies. Settings exist in three copies (main, primary dialog,
' secondary dialog) that move between each other by cloning, so edits in one never alias another.
Imports System.Xml
Public Class DMSChannel
    Dim m_MyLock As New Object
    Dim m_ParentData As DMSData = Nothing

    Private m_ReferenceValues As New List(Of Decimal)
    Private m_CurrentValues As New List(Of Decimal)
    Private m_HistoryValues As New List(Of List(Of Decimal))
    Dim m_No As Integer
    Private m_ChangesMade As Boolean = False
    Private m_BadCurve As Boolean = False
    Dim m_UpperBound As New List(Of Decimal)
    Dim m_LowerBound As New List(Of Decimal)
    Dim m_MaximumPressure As Integer = 0
    Dim m_NewCycle As Boolean = True

    Dim m_GoodBadHist As New Queue(Of Boolean)


    Dim m_Settings As New ChannelSettings
    Dim m_PrimaryDialogSettings As New ChannelSettings
    Dim m_SecondaryDialogSettings As New ChannelSettings

    Public ReadOnly Property MaximumPressure As Integer
        Get
            Return m_MaximumPressure
        End Get
    End Property
    ''' <summary>
    ''' History is seeded with two empty curves, so index 0 always exists for SetCurrentAsReference,
    ''' and AvailibleHistoryCount stays at 2.
    ''' </summary>
    Public Sub New(ByVal No As Integer, ByVal DMSParent As DMSData)
        m_ParentData = DMSParent
        m_No = No
        For c = 0 To 1
            m_HistoryValues.Add(New List(Of Decimal))
        Next

    End Sub
    Public Sub Save(ByVal xmlWriter As XmlWriter)
        With xmlWriter
            .WriteStartElement("DMSChannel")
            ' The LowerBound and UpperBound attributes below store the settings' pressure
            ' differences, not the computed bound curves.
            .WriteAttributeString("No", No.ToString())
            .WriteAttributeString("Sensitivity", m_Settings.Sensitivity)
            .WriteAttributeString("RefZone", m_Settings.RefZoneNo)

            ' Reference values are written space-separated in the current culture's number format,
            ' so reading them back needs the same culture.
            Dim m3 = CType(System.Globalization.NumberFormatInfo.CurrentInfo.Clone(), System.Globalization.NumberFormatInfo)
            Dim s = (From c1 In m_ReferenceValues Select c1.ToString(m3)).ToArray
            .WriteAttributeString("ReferenceValues", String.Join(" ", s))

            .WriteAttributeString("LowerBound", Settings.GoodBadLowerMaxPressureDifference)
            .WriteAttributeString("UpperBound", Settings.GoodBadUpperMaxPressureDifference)
            .WriteEndElement()
        End With
        ' Writing the element counts as persisting the channel, so pending changes are cleared.
        m_ChangesMade = False
    End Sub

    Function AvailibleHistoryCount() As Integer
        Return m_HistoryValues.Count
    End Function

    ''' <summary>
    ''' Dialog edits flow secondary to primary to main; each step clones, so the target never shares
    ''' its highlighted-age dictionary with the source.
    ''' </summary>
    Public Sub ApplySecondaryToPrimaryDialogDisplaySettings()
        m_PrimaryDialogSettings = m_SecondaryDialogSettings.Clone()
    End Sub

    Public Sub ApplyPrimaryToMainDialogDisplaySettings()
        m_Settings = m_PrimaryDialogSettings.Clone()
    End Sub

    Public Sub ResetPrimaryDialogSettings()
        m_PrimaryDialogSettings = m_Settings.Clone()
        m_SecondaryDialogSettings = m_Settings.Clone()
    End Sub
    Public Sub ResetSecondaryDialogSettings()
        m_SecondaryDialogSettings = m_PrimaryDialogSettings.Clone()
    End Sub
 
    Public ReadOnly Property BadCurve As Boolean
        Get
            Return m_BadCurve
        End Get
    End Property

    Public Sub MoveCurrentToHistoric()
        SyncLock m_MyLock
            ' The finished list itself becomes history and a fresh list replaces it; inserting
            ' then trimming keeps exactly two history curves, newest first.
            m_HistoryValues.Insert(0, m_CurrentValues)
            m_CurrentValues = New List(Of Decimal)
            If m_HistoryValues.Count > 2 Then
                m_HistoryValues.RemoveAt(m_HistoryValues.Count - 1)
            End If
        End SyncLock
        ' These flags are reset so the next cycle can be judged and reported as bad again.
        m_BadCurve = False
        m_MaximumPressure = 0
        m_NewCycle = True
    End Sub

    Public ReadOnly Property No As Integer
        Get
            Return m_No
        End Get
    End Property

    Public ReadOnly Property Settings As ChannelSettings
        Get

            Return m_Settings
        End Get
    End Property

    Public ReadOnly Property PrimaryDialogSettings As ChannelSettings
        Get

            Return m_PrimaryDialogSettings
        End Get
    End Property

    Public ReadOnly Property SecondaryDialogSettings As ChannelSettings
        Get

            Return m_SecondaryDialogSettings
        End Get
    End Property

    Public Sub SetCurrentAsReference()
        ' A current curve with at most 90% of MaxEntries counts as incomplete, so the last
        ' finished curve is used instead; with MaxEntries 100, a curve of 90 samples takes
        ' history(0).
        If m_CurrentValues.Count <= m_ParentData.MaxEntries * 0.9 Then
            SetReferenceValues(m_HistoryValues(0))
        Else
            SetReferenceValues(m_CurrentValues.ToList)
        End If
    End Sub

    Dim m_isReferenceSet As Boolean

    Public ReadOnly Property IsReferenceSet As Boolean
        Get
            Return m_isReferenceSet
        End Get
    End Property

    Public Sub DelCurrentReference()
        SyncLock m_MyLock
            m_ReferenceValues.Clear()
            ' With an empty reference the bounds become empty, which turns off bound checks in
            ' AppendToCurrentValue.
            CalculateBounds()
            m_isReferenceSet = False
            m_ChangesMade = True
        End SyncLock

    End Sub

    Public ReadOnly Property UpperBound As List(Of Decimal)
        Get
            Return m_UpperBound
        End Get
    End Property

    Public ReadOnly Property LowerBound As List(Of Decimal)
        Get
            Return m_LowerBound
        End Get
    End Property

    Sub CalculateBounds()
        ' Bounds use the main settings and the parent's timing tolerance; within this class they
        ' are recomputed only when the reference is set, deleted or cleared.
        m_UpperBound = CalculateOffsetCurve(m_ReferenceValues, m_ParentData.GoodBadMaxTimingDifference, m_Settings.GoodBadUpperMaxPressureDifference, False)
        m_LowerBound = CalculateOffsetCurve(m_ReferenceValues, m_ParentData.GoodBadMaxTimingDifference, m_Settings.GoodBadLowerMaxPressureDifference, True)
    End Sub

    Public Property ChangesMade As Boolean
        Get
            Return m_ChangesMade
        End Get

        Set(value As Boolean)
            m_ChangesMade = value
        End Set
    End Property

    Public ReadOnly Property ReferenceValuesCopy As List(Of Decimal)
        Get
            Dim retVal As List(Of Decimal)
            SyncLock m_MyLock
                retVal = m_ReferenceValues.ToList
            End SyncLock
            Return retVal
        End Get
    End Property

    Public ReadOnly Property CurrentValuesCopy As List(Of Decimal)
        Get
            Dim retVal As List(Of Decimal)
            SyncLock m_MyLock
                retVal = m_CurrentValues.ToList
            End SyncLock
            Return retVal
        End Get
    End Property

    Public ReadOnly Property HistoryValuesCopy As List(Of List(Of Decimal))
        Get
            Dim retVal As List(Of List(Of Decimal))
            SyncLock m_MyLock
                ' Only the outer list is new; the curve lists inside are the same objects as in
                ' history.
                retVal = m_HistoryValues.ToList
            End SyncLock
            Return retVal
        End Get
    End Property
    Public ReadOnly Property GoodBadIsActive As Boolean
        Get
            Return IsReferenceSet
        End Get
    End Property

    Public Sub SetReferenceValues(ByVal Reference As List(Of Decimal), Optional ByVal SetChangesMade As Boolean = True)
        SyncLock m_MyLock
            ' The caller's list is copied, so later changes to it do not move the reference or its
            ' bounds.
            m_ReferenceValues = Reference.ToList
            CalculateBounds()
            m_isReferenceSet = True
            If SetChangesMade Then m_ChangesMade = True
        End SyncLock
    End Sub

    Public Sub AppendToCurrentValue(ByVal value As Decimal)
        SyncLock m_MyLock
            m_CurrentValues.Add(value)

            ' A sample is checked against the bound at its own index only while the bounds are at
            ' least as long as the current curve; samples past the reference length, or any sample
            ' with no reference, are never marked bad.
            If m_LowerBound.Count >= m_CurrentValues.Count Then
                If value <= m_LowerBound(m_CurrentValues.Count - 1) Then m_BadCurve = True
                If value >= m_UpperBound(m_CurrentValues.Count - 1) Then m_BadCurve = True
            End If

            ' m_NewCycle lets the parent hear about a bad curve only once per cycle, until
            ' MoveCurrentToHistoric sets it again; the call is made while m_MyLock is held.
            If m_NewCycle And m_BadCurve Then
                m_NewCycle = False
                m_ParentData.NewBadCurve(No)
            End If


            ' The Decimal maximum is stored in an Integer field, so the peak is kept as a rounded
            ' whole number.
            m_MaximumPressure = Math.Max(m_MaximumPressure, value)


        End SyncLock
    End Sub

    ''' <summary>
    ''' New Cycle Completed: If isBad Then the bad curve was bad
    ''' </summary>
    Public Sub NewGoodBadCurve(ByVal isBad As Boolean)
        ' The queue holds only the newest results, up to the parent's count; with a limit of 0 or
        ' less it is emptied on every call.
        m_GoodBadHist.Enqueue(isBad)
        While m_GoodBadHist.Count > m_ParentData.MaximumBadCountReferenceCount
            m_GoodBadHist.Dequeue()

        End While
    End Sub

    Public Sub ClearReference()
        SyncLock m_MyLock
            m_ReferenceValues = New List(Of Decimal)
            CalculateBounds()
            m_isReferenceSet = False
        End SyncLock
        m_ChangesMade = True
    End Sub

    ''' <summary>
    ''' Each output point takes the extreme of the reference within XOffset samples on either side,
    ''' shifted by YOffset; for data 100, 120, 110 with XOffset 1 and YOffset 50, the upper curve is
    ''' 170, 170, 170 and the lower is 50, 50, 60. The output has as many points as the data, so
    ''' empty data gives empty bounds.
    ''' </summary>
    Private Function CalculateOffsetCurve(ByVal data As List(Of Decimal), ByVal XOffset As Integer, ByVal YOffset As Integer, ByVal isLower As Boolean)
        Dim retVal As New List(Of Decimal)

        For c = 0 To data.Count - 1
            ' Yval is an Integer, so each bound point is rounded to a whole number; the start
            ' values make the first in-range sample win the Min or Max.
            Dim Yval As Integer
            If isLower Then
                Yval = Integer.MaxValue
            Else
                Yval = 0
            End If

            For c2 = c - XOffset To c + XOffset
                If c2 >= 0 And c2 <= data.Count - 1 Then
                    If isLower Then
                        Yval = Math.Min(Yval, data(c2) - YOffset)
                    Else
                        Yval = Math.Max(Yval, data(c2) + YOffset)
                    End If
                End If

            Next
            Math.Max(Yval, 0)

            retVal.Add(Yval)
        Next
        Return retVal
    End Function
End Class

Public Class ChannelSettings
    Public GlobalVisible As Boolean
    Public ShowCurrent As Boolean = True
    Private m_ShowHist As New Dictionary(Of Integer, Boolean)
    Default Public Property ShowHistoric(Age As Integer) As Boolean
        Get
            ' Ages that were never set read as not shown.
            Return m_ShowHist.ContainsKey(Age) AndAlso m_ShowHist(Age)
        End Get
        Set(value As Boolean)
            m_ShowHist(Age) = value
        End Set
    End Property
    Public ShowRef As Boolean
    Public Sensitivity As Decimal = 10
    Public RefZoneNo As Integer = 0
    Public GoodBadLowerMaxPressureDifference As Integer = 50
    Public GoodBadUpperMaxPressureDifference As Integer = 50
    ''' <summary>
    ''' Reset leaves GlobalVisible, sensitivity, reference zone and the pressure differences
    ''' unchanged.
    ''' </summary>
    Public Sub Reset()
        ShowCurrent = True
        ShowRef = False

        m_ShowHist = New Dictionary(Of Integer, Boolean)
    End Sub
    Function Clone() As ChannelSettings
        Dim retVal As New ChannelSettings
        retVal.GlobalVisible = Me.GlobalVisible
        retVal.ShowCurrent = Me.ShowCurrent
        retVal.ShowRef = Me.ShowRef
        retVal.ShowCurrent = Me.ShowCurrent
        ' The dictionary is copied so that toggling history visibility on the clone leaves the
        ' original unchanged.
        retVal.m_ShowHist = New Dictionary(Of Integer, Boolean)(Me.m_ShowHist)
        retVal.Sensitivity = Me.Sensitivity
        retVal.RefZoneNo = Me.RefZoneNo
        retVal.GoodBadLowerMaxPressureDifference = Me.GoodBadLowerMaxPressureDifference
        retVal.GoodBadUpperMaxPressureDifference = Me.GoodBadUpperMaxPressureDifference
        Return retVal
    End Function
End Class
