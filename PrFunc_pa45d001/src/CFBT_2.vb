' Runs three kinds of asynchronous device jobs over the communication object: reading analysis
' data, reading an empty spectrum and writing an empty spectrum; it also runs a group upload of a
' range of arguments and decodes the hex strings it reads. Each public job method checks the
' argument at the given offset and resets the job control data. It then sets a starting state and
' issues one request. From then on the write, read and error callbacks and the one-shot timer move
' the state machine forward. They poll an update argument, transfer the data arguments one at a
' time and end with JobFinished. Init must be called before any job, and Close ends the session.
Option Explicit On
Option Strict On
Option Compare Binary

Imports IKS.DTM.PrivateFunctions
Imports System.Timers

''' <summary>
''' Only one job can run at a time, because every callback dispatches on the single m_JobCtrl.State
''' value and shares m_ParameterCounter.
''' </summary>
Friend Class CFBT_2

#Region "Definitions"


    ''' <summary>
    ''' The prefix names the job; StartUpdate, Timeout, InProgress and Read or Write mark the steps
    ''' in order. The timer runs only in the Timeout states, and an async request is pending in the
    ''' other states.
    ''' </summary>
    Private Enum eStates
        NoAction
        AnalysisStartUpdate
        AnalysisTimeout
        AnalysisUpdateInProgress
        AnalysisDataRead
        EmptySpectrumStartUpdateRead
        EmptySpectrumReadTimeout
        EmptySpectrumUpdateInProgress
        EmptySpectrumRead
        EmptySpectrumActionInProgress
        EmptySpectrumActionTimeout
        EmptySpectrumWrite
        EmptySpectrumStartUpdateWrite
        CompleteUpload
        RaiseJobFinishEvent
    End Enum

    ''' <summary>
    ''' Holds the control data for the current job; InitJob resets the flags, state and data string,
    ''' and the job start methods fill in the parameter indexes and timeouts.
    ''' </summary>
    Private Structure T_TASK_CONTROL
        Dim CancelJob As Boolean            ' Cancel job request flag
        Dim TaskFailed As Boolean           ' Indicates task can't be completed (informs state machine)
        Dim FinishReason As eJobFinishedReason ' Reason of job termination
        Dim State As eStates                ' State variable (see eStates)
        Dim DataString As String            ' Global data string
        ''' <summary>
        ''' Index into m_FunArgs of the argument that is written to start an update and then read to
        ''' poll it.
        ''' </summary>
        Dim UpdateParam As Integer
        Dim DataBeginParam As Integer       ' The first parameter of the array '
        Dim DataEndParam As Integer         ' The last parameter of the array '
        ''' <summary>
        ''' Timer interval used once after the update start is written; RepeatTimeout is the
        ''' interval between later polls. Both are taken from m_FunArgs, and System.Timers.Timer
        ''' needs them to be positive.
        ''' </summary>
        Dim UpdateTimeout As Double
        Dim RepeatTimeout As Double
    End Structure

    ''' <summary>
    ''' Passed with JobFinished; every outcome except Success comes through CancelJob.
    ''' </summary>
    Friend Enum eJobFinishedReason
        Success
        StartUpdateFailed
        WaitUpdateFailed
        TranfserError
        UserRequest
        ConnectionBroken
    End Enum

#End Region

#Region "Variables"

    Private m_RC As New CRawConv
    ''' <summary>
    ''' Set when the data transfer phase of a job begins, after polling ends; exposed as
    ''' ActionStartTime.
    ''' </summary>
    Private m_TimeStamp As DateTime
    ''' <summary>
    ''' Number of replies still expected; it is counted down per matching read or write, and also
    ''' per error while uploading.
    ''' </summary>
    Private m_ParameterCounter As Integer     ' Used as counter by parameter services

    ' Task control data
    Private m_JobCtrl As T_TASK_CONTROL

    ' Argument array pointer
    Private m_FunArgs() As IFunctionArgument
    ''' <summary>
    ''' Used to show error dialogs from the request helpers and InitJob.
    ''' </summary>
    Private m_AppEnv As IAppEnvironment

    ' DTM.PrivateFunctions.ICommunication object declaration WithEvent (see DTM_PrivateFunctions.dll)
    Private WithEvents m_Comm As ICommunication
    ''' <summary>
    ''' One-shot timer (AutoReset is False), re-armed by Timeout for each wait. Elapsed is raised on
    ''' a thread-pool thread because no SynchronizingObject is set.
    ''' </summary>
    Private WithEvents m_Timer As System.Timers.Timer

    ' CFBT_2 class event declaration
    Friend Event JobFinished(ByVal a_Reason As eJobFinishedReason)

#End Region

#Region "Public properties and functions"
#Region "Data types definition"

    ''' <summary>
    ''' Filled by the structured GetES from the hex string, at these byte offsets: TotalSize 0,
    ''' Source 2, Type 3, Recording 4, Gain 5, SpectraOptions 6, Range 8, DistanceMin 12,
    ''' DistanceMax 16, PointsNum 20 and SpectrumSize 22. That makes 24 header bytes, or 48 hex
    ''' characters.
    ''' </summary>
    Friend Structure T_EmptySpectrumHeader
        Public TotalSize As Integer
        Public Source As Byte
        Public Type As Byte
        Public Recording As Byte
        Public Gain As Byte
        Public SpectraOptions As Integer
        Public Range As Single
        Public DistanceMin As Single
        Public DistanceMax As Single
        Public PointsNum As Integer
        Public SpectrumSize As Integer
    End Structure

    ''' <summary>
    ''' ES_Data holds one value per 2 data bytes, so it has SpectrumSize \ 2 entries.
    ''' </summary>
    Friend Structure T_EmptySpectrum
        Public Header As T_EmptySpectrumHeader
        Public ES_Data() As Integer
    End Structure

    ''' <summary>
    ''' Results of the structured GetES, checked in this order: length, total size, point count,
    ''' type, spectrum size, data size and point count zero.
    ''' </summary>
    Friend Enum eESDataTest
        ES_Correct
        ES_NotExist
        ES_WrongPointsNum
        ES_WrongSpectrumSize
        ES_WrongDataSize
        ES_WrongLengthOfString
        ES_WrongSpectrumType
    End Enum

#End Region

    ' Requests-related functions
    Public ReadOnly Property ExtractedData() As String
        Get
            ' Concatenation of the values read during the data phase, in argument order from
            ' DataBeginParam; InitJob clears it.
            Return m_JobCtrl.DataString
        End Get
    End Property

    Public ReadOnly Property IsInProgress() As Boolean
        Get
            ' Every path sets NoAction before raising JobFinished.
            Return (m_JobCtrl.State <> eStates.NoAction)
        End Get
    End Property

    Public ReadOnly Property ActionStartTime() As DateTime
        Get
            Return m_TimeStamp
        End Get
    End Property

    ' Communication functions
    Public ReadOnly Property IFA() As IFunctionArgument()
        Get
            ' Exposes the same array passed to Init, so values the jobs store in it are visible to
            ' the caller.
            Return m_FunArgs
        End Get
    End Property

    ''' <summary>
    ''' A running job is cancelled first, so JobFinished fires with UserRequest before the
    ''' connection closes.
    ''' </summary>
    Friend Function Close() As Boolean
        If m_JobCtrl.State <> eStates.NoAction Then CancelJob(eJobFinishedReason.UserRequest)

        If (m_Comm Is Nothing) = False Then m_Comm.closeConnection()

        m_FunArgs = Nothing
        m_AppEnv = Nothing
        ' Setting the WithEvents fields to Nothing also detaches their event handlers, so no late
        ' callback reaches this instance.
        m_Comm = Nothing
        m_Timer = Nothing
        Close = True
    End Function


    ''' <summary>
    ''' Returns False if anything throws, including a Nothing environment or a failing
    ''' openConnection; fields set before the failure stay set.
    ''' </summary>
    Friend Function Init(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        Try
            m_FunArgs = a_args
            m_AppEnv = a_env

            m_Comm = a_env.Communication

            m_Timer = New System.Timers.Timer
            ' The timer must fire only once per wait; Timeout re-enables it for each poll
            ' interval.
            m_Timer.AutoReset = False

            m_Comm.openConnection(TValidateType.None)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "Request-related functions"

    'Read Empty Spectrum
    Public Function ReadEmptySpectrum(ByVal aEmptySpectrumOffset As Integer) As Boolean

        ' Argument offset+0 must have a communication item; otherwise InitJob shows the
        ' not-connected message and no request is sent.
        If Not InitJob(aEmptySpectrumOffset + 0) Then Return False
        m_JobCtrl.UpdateParam = aEmptySpectrumOffset + 0
        m_JobCtrl.DataBeginParam = aEmptySpectrumOffset + 3
        m_JobCtrl.DataEndParam = aEmptySpectrumOffset + 12
        ' The layout is relative to the offset: +0 is the update argument, +3 to +12 are ten data
        ' arguments, and +14 and +15 are the timeouts.
        m_JobCtrl.UpdateTimeout = m_FunArgs(aEmptySpectrumOffset + 14).DoubleValue
        m_JobCtrl.RepeatTimeout = m_FunArgs(aEmptySpectrumOffset + 15).DoubleValue

        ' The state must be set before the write, because WriteAsyncEvent dispatches on it as soon
        ' as the write completes.
        m_JobCtrl.State = eStates.EmptySpectrumStartUpdateRead
        WriteParameter(m_JobCtrl.UpdateParam, (1).ToString)

        Return True
    End Function

    'Write Empty Spectrum
    Public Function WriteEmptySpectrum(ByVal aEmptySpectrumOffset As Integer, ByVal aESData As String) As Boolean
        Dim lTempString As String
        Dim lParameterCounter As Integer
        Dim I As Integer

        If Not InitJob(aEmptySpectrumOffset + 0) Then Return False
        m_JobCtrl.UpdateParam = aEmptySpectrumOffset + 0
        m_JobCtrl.DataBeginParam = aEmptySpectrumOffset + 3
        m_JobCtrl.DataEndParam = aEmptySpectrumOffset + 12
        m_JobCtrl.UpdateTimeout = m_FunArgs(aEmptySpectrumOffset + 14).DoubleValue
        m_JobCtrl.RepeatTimeout = m_FunArgs(aEmptySpectrumOffset + 15).DoubleValue

        'copying data into function arguments
        lParameterCounter = 0
        ' Fills the ten data arguments with consecutive chunks of 222 characters. For example, 500
        ' characters give chunks of 222, 222 and 56, and the last seven arguments get empty
        ' strings. Text beyond 2220 characters is not stored.
        For I = m_JobCtrl.DataBeginParam To m_JobCtrl.DataEndParam
            'taking 222 symbols to lTempString
            If aESData.Length >= 222 Then
                lTempString = aESData.Substring(0, 222)
                aESData = aESData.Remove(0, 222)
            Else
                lTempString = aESData
                aESData = String.Empty
            End If

            'save to Function Argument
            m_FunArgs(I).Value = lTempString

            lParameterCounter += 1
        Next I

        ' The update argument is read first; the data writes begin only when ReadAsyncEvent sees
        ' the value 0.
        m_JobCtrl.State = eStates.EmptySpectrumActionInProgress
        ReadParameter(m_JobCtrl.UpdateParam)

        Return True
    End Function

    'Read Analysis Data
    Public Function ReadAnalysisData(ByVal aAnalysisDataOffset As Integer) As Boolean

        ' Analysis data uses a different layout: +0 is the update argument, +1 to +11 are eleven
        ' data arguments, and +12 and +13 are the timeouts.
        If Not InitJob(aAnalysisDataOffset + 0) Then Return False
        m_JobCtrl.UpdateParam = aAnalysisDataOffset + 0
        m_JobCtrl.DataBeginParam = aAnalysisDataOffset + 1
        m_JobCtrl.DataEndParam = aAnalysisDataOffset + 11
        m_JobCtrl.UpdateTimeout = m_FunArgs(aAnalysisDataOffset + 12).DoubleValue
        m_JobCtrl.RepeatTimeout = m_FunArgs(aAnalysisDataOffset + 13).DoubleValue

        ' The flow then matches the empty spectrum read: write 1, wait UpdateTimeout, poll, then
        ' read the data arguments one at a time.
        m_JobCtrl.State = eStates.AnalysisStartUpdate
        WriteParameter(m_JobCtrl.UpdateParam, (1).ToString)

        Return True
    End Function

    ''' <summary>
    ''' Converts the first a_AnalysisDataSize bytes, at two hex characters each, into a_ArrB. A
    ''' string that is too short or a failed conversion returns False. On a failed conversion a_ArrB
    ''' has already been resized and is partly filled.
    ''' </summary>
    Public Function GetAD(ByRef a_ArrB() As Byte, ByVal a_Src As String, ByVal a_AnalysisDataSize As Integer) As Boolean
        Dim I As Integer
        Dim lMaxIdx As Integer

        ' Exit Function leaves the Boolean result at its default, False.
        If a_Src Is Nothing OrElse a_Src.Length < (a_AnalysisDataSize * 2) Then Exit Function

        lMaxIdx = a_AnalysisDataSize
        ReDim a_ArrB(lMaxIdx - 1)

        For I = 0 To lMaxIdx - 1
            If m_RC.FromHex(a_ArrB(I), a_Src, I * 2) = False Then Exit Function
        Next

        Return True
    End Function

    ''' <summary>
    ''' Returns every byte after the first four. For example, a 48-character string gives 24 bytes,
    ''' so a_ArrB gets 20 entries taken from character 8 onward.
    ''' </summary>
    Public Function GetES(ByRef a_ArrB() As Byte, ByVal a_Src As String) As Boolean
        Dim I As Integer
        Dim lMaxIdx As Integer

        If a_Src Is Nothing OrElse a_Src.Length < 48 Then Exit Function

        ' Bytes 0 to 3 are skipped; the conversion below starts at character (I + 4) * 2.
        lMaxIdx = (a_Src.Length \ 2) - 4
        ReDim a_ArrB(lMaxIdx - 1)

        For I = 0 To lMaxIdx - 1
            If m_RC.FromHex(a_ArrB(I), a_Src, (I + 4) * 2) = False Then Exit Function
        Next

        Return True

    End Function

    ''' <summary>
    ''' Validates the header before decoding it. a_ES_Out is assigned only when ES_Correct is
    ''' returned, so on any other result the caller keeps its previous value.
    ''' </summary>
    Public Function GetES(ByRef a_ES_Out As T_EmptySpectrum, ByVal a_Src As String) As eESDataTest
        Dim I As Integer
        Dim SpectrumSize As Integer
        Dim ES_Data As T_EmptySpectrum

        'Check if string has correct size
        If a_Src.Length < 48 Then Return eESDataTest.ES_WrongLengthOfString

        'taking values from data string
        ES_Data.Header.TotalSize = m_RC.GetIntegerFromUint16(a_Src, 0)
        ' Type is read early because the spectrum size check depends on it; the remaining header
        ' fields are read only after all checks pass.
        m_RC.FromHex(ES_Data.Header.Type, a_Src, 6)
        ES_Data.Header.PointsNum = m_RC.GetIntegerFromUint16(a_Src, 40)
        ES_Data.Header.SpectrumSize = m_RC.GetIntegerFromUint16(a_Src, 44)

        'Check if everything is consistent with description
        If ES_Data.Header.TotalSize <> ES_Data.Header.SpectrumSize + 24 Then Return eESDataTest.ES_WrongLengthOfString
        ' Zero passes this check so that an empty but consistent spectrum reaches the ES_NotExist
        ' result below.
        If ES_Data.Header.PointsNum <> 0 And
        ES_Data.Header.PointsNum <> 64 And
        ES_Data.Header.PointsNum <> 128 And
        ES_Data.Header.PointsNum <> 256 And
        ES_Data.Header.PointsNum <> 512 And
        ES_Data.Header.PointsNum <> 1024 Then Return eESDataTest.ES_WrongPointsNum

        'Check if everything is consistent with description.
        'Check type of data 
        Select Case ES_Data.Header.Type
            ' Example: PointsNum 128 with Type 0 needs SpectrumSize 256, TotalSize 280 and a
            ' string of 560 characters; with Type 1 it needs SpectrumSize 512.
            Case 0 : SpectrumSize = ES_Data.Header.PointsNum * 2
            Case 1 : SpectrumSize = ES_Data.Header.PointsNum * 4
            Case Else : Return eESDataTest.ES_WrongSpectrumType
        End Select


        If SpectrumSize <> ES_Data.Header.SpectrumSize Then Return eESDataTest.ES_WrongSpectrumSize
        ' The string must hold exactly the 24 header bytes plus the spectrum bytes; extra
        ' characters fail as well as missing ones.
        If (a_Src.Length \ 2) - 24 <> ES_Data.Header.SpectrumSize Then Return eESDataTest.ES_WrongDataSize
        ' With zero points the other checks only pass for a 48-character string with TotalSize 24,
        ' and the result is ES_NotExist.
        If ES_Data.Header.PointsNum = 0 Then Return eESDataTest.ES_NotExist

        'reading data from string
        m_RC.FromHex(ES_Data.Header.Source, a_Src, 4)
        m_RC.FromHex(ES_Data.Header.Recording, a_Src, 8)
        m_RC.FromHex(ES_Data.Header.Gain, a_Src, 10)
        ES_Data.Header.SpectraOptions = m_RC.GetIntegerFromUint16(a_Src, 12)
        ES_Data.Header.Range = m_RC.GetIntegerFromUint16(a_Src, 16)
        m_RC.FromHex(ES_Data.Header.DistanceMin, a_Src, 24, 0)
        m_RC.FromHex(ES_Data.Header.DistanceMax, a_Src, 32, 0)

        ' Each entry takes 4 hex characters from character 48 on. Type 0 is read as unsigned and
        ' Type 1 as signed 16-bit values.
        ReDim ES_Data.ES_Data(ES_Data.Header.SpectrumSize \ 2 - 1)
        For I = 0 To ES_Data.ES_Data.Length - 1
            Select Case ES_Data.Header.Type
                Case 0 : ES_Data.ES_Data(I) = m_RC.GetIntegerFromUint16(a_Src, 48 + I * 4)
                Case 1 : ES_Data.ES_Data(I) = m_RC.GetIntegerFromInt16(a_Src, 48 + I * 4)
            End Select
        Next
        a_ES_Out = ES_Data
        Return eESDataTest.ES_Correct

    End Function

    ''' <summary>
    ''' Does nothing once TaskFailed is set, so callbacks that arrive after CancelJob cannot start
    ''' new requests.
    ''' </summary>
    Private Sub ReadParameter(ByVal aArgIndex As Integer)

        Try
            If m_JobCtrl.TaskFailed Then Exit Sub

            ' The connection is reopened before each request; any exception shows a dialog and
            ' cancels the job with ConnectionBroken.
            m_Comm.openConnection(TValidateType.None)
            m_Comm.readAsync(m_FunArgs(aArgIndex).CommunicationItem)
        Catch ex As Exception
            m_AppEnv.ShowMessage("Error reading parameter" & vbCrLf & ex.Message, "Read Request", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            CancelJob(eJobFinishedReason.ConnectionBroken)
            Exit Sub
        End Try

    End Sub

    Private Sub ReadParameters(ByVal aCommItems() As String)
        Try
            If m_JobCtrl.TaskFailed Then Exit Sub

            ' The counter is set before the group read is issued, so ReadAsyncEvent and
            ' ErrorAsyncEvent can count each item's reply down to zero.
            m_ParameterCounter = aCommItems.Length

            m_Comm.openConnection(TValidateType.None)
            m_Comm.readAsyncGroup(aCommItems)
        Catch ex As Exception
            m_AppEnv.ShowMessage("Error reading parameters" & vbCrLf & ex.Message, "Read Request", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            CancelJob(eJobFinishedReason.ConnectionBroken)
            Exit Sub
        End Try

    End Sub

    Private Sub WriteParameter(ByVal aArgIndex As Integer, ByVal aArgValue As String)
        Try
            If m_JobCtrl.TaskFailed Then Exit Sub

            m_Comm.openConnection(TValidateType.None)
            m_Comm.writeAsync(m_FunArgs(aArgIndex).CommunicationItem, aArgValue)
        Catch ex As Exception
            m_AppEnv.ShowMessage("Error writing parameter" & vbCrLf & ex.Message, "Write Request", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            CancelJob(eJobFinishedReason.ConnectionBroken)
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Sets the counter for a group write; the callbacks shown only count down replies in the
    ''' CompleteUpload state.
    ''' </summary>
    Private Sub WriteParameters(ByVal aCommItems() As String, ByVal aArgValues() As String)
        Try
            If m_JobCtrl.TaskFailed Then Exit Sub

            m_ParameterCounter = aCommItems.Length

            m_Comm.openConnection(TValidateType.None)
            m_Comm.writeAsyncGroup(aCommItems, aArgValues)
        Catch ex As Exception
            m_AppEnv.ShowMessage("Error writing parameters" & vbCrLf & ex.Message, "Write Request", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            CancelJob(eJobFinishedReason.ConnectionBroken)
            Exit Sub
        End Try

    End Sub


    ''' <summary>
    ''' An empty communication item on the given argument is taken to mean the device is not
    ''' connected. FinishReason is not reset, only the flags, state and data string.
    ''' </summary>
    Private Function InitJob(ByVal aVerificationCommItem As Integer) As Boolean
        If (m_FunArgs(aVerificationCommItem).CommunicationItem = "") Then
            m_AppEnv.ShowMessage("Device is not connected", "Diagnosis Data Transfer", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End If

        ' indicates if cancel job was requested
        m_JobCtrl.CancelJob = False
        ' indicates if job execution failed
        m_JobCtrl.TaskFailed = False
        ' state machine current state
        m_JobCtrl.State = eStates.NoAction
        ' data string
        m_JobCtrl.DataString = ""

        Return True
    End Function

    ''' <summary>
    ''' Setting TaskFailed blocks any further requests, and abortAllAsync drops pending ones.
    ''' JobFinished is raised synchronously on the caller's thread.
    ''' </summary>
    Public Sub CancelJob(ByVal a_reason As eJobFinishedReason)
        m_JobCtrl.TaskFailed = True
        m_JobCtrl.FinishReason = a_reason
        m_JobCtrl.State = eStates.NoAction

        If (m_Comm Is Nothing = False) Then m_Comm.abortAllAsync()
        RaiseEvent JobFinished(m_JobCtrl.FinishReason)
    End Sub


    Private Sub Timeout(ByVal aNewState As eStates, ByVal aInterval As Double)
        ' Disabling first means a wait that is still pending is replaced rather than followed by a
        ' second Elapsed.
        m_Timer.Enabled = False
        m_JobCtrl.State = aNewState
        ' The System.Timers.Timer interval is in milliseconds.
        m_Timer.Interval = aInterval
        m_Timer.Enabled = True
    End Sub


#End Region

#Region "Communication Events"

    ''' <summary>
    ''' Errors are handled in two steps. A class A error with a missing, empty or zero first
    ''' response code cancels with ConnectionBroken whatever the state. Any other error is mapped by
    ''' the current state. Exceptions raised inside are swallowed.
    ''' </summary>
    Private Sub ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Handles m_Comm.ErrorAsyncEvent
        Try
            ' part without current states 
            If a_args.ResponseCodeClass = TResponseCodeClass.A Then
                If a_args.ResponseCode Is Nothing Then
                    CancelJob(eJobFinishedReason.ConnectionBroken)
                    Exit Sub
                ElseIf a_args.ResponseCode.Length = 0 Then
                    CancelJob(eJobFinishedReason.ConnectionBroken)
                    Exit Sub
                ElseIf a_args.ResponseCode(0) = 0 Then
                    CancelJob(eJobFinishedReason.ConnectionBroken)
                    Exit Sub
                End If
            End If

            ' part with current states
            Select Case m_JobCtrl.State
                ' During an upload an error counts as a reply, so the job still finishes with
                ' Success once every item has answered, even if some values were not stored.
                Case eStates.CompleteUpload
                    m_ParameterCounter -= 1
                    If m_ParameterCounter = 0 Then
                        m_JobCtrl.State = eStates.NoAction
                        RaiseEvent JobFinished(eJobFinishedReason.Success)
                    End If

                Case eStates.RaiseJobFinishEvent
                    CancelJob(eJobFinishedReason.TranfserError)

                ' Errors in the timer wait states and in NoAction are ignored.
                Case eStates.AnalysisStartUpdate, _
                     eStates.EmptySpectrumStartUpdateRead, _
                     eStates.EmptySpectrumStartUpdateWrite
                    CancelJob(eJobFinishedReason.StartUpdateFailed)

                Case eStates.AnalysisUpdateInProgress, _
                     eStates.EmptySpectrumUpdateInProgress, _
                     eStates.EmptySpectrumActionInProgress
                    CancelJob(eJobFinishedReason.WaitUpdateFailed)

                Case eStates.AnalysisDataRead, _
                     eStates.EmptySpectrumRead, _
                     eStates.EmptySpectrumWrite
                    CancelJob(eJobFinishedReason.TranfserError)

            End Select

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Runs on each completed read. It handles the upload, the polls of the update argument and the
    ''' sequential data reads.
    ''' </summary>
    Private Sub ReadAsyncEvent(ByVal a_args As IReadItemEventArgs) Handles m_Comm.ReadAsyncEvent
        Dim lArg As IFunctionArgument

        Select Case m_JobCtrl.State

            ' Every argument whose communication item matches the reply gets the value, and each
            ' match counts down the remaining replies.
            Case eStates.CompleteUpload
                For Each lArg In m_FunArgs
                    If lArg.CommunicationItem = a_args.Item Then
                        lArg.Value = a_args.Value
                        m_ParameterCounter -= 1
                    End If
                Next
                If m_ParameterCounter = 0 Then
                    m_JobCtrl.State = eStates.NoAction
                    RaiseEvent JobFinished(eJobFinishedReason.Success)
                End If

            Case eStates.RaiseJobFinishEvent
                m_JobCtrl.State = eStates.NoAction
                RaiseEvent JobFinished(m_JobCtrl.FinishReason)

            Case eStates.AnalysisUpdateInProgress
                ' A poll value of 1 or 2 keeps the job polling every RepeatTimeout. Any other
                ' value starts the data reads, for example 11 reads for analysis data, from
                ' DataBeginParam to DataEndParam.
                If (a_args.IntValue = 1) Or (a_args.IntValue = 2) Then
                    Timeout(eStates.AnalysisTimeout, m_JobCtrl.RepeatTimeout)
                Else
                    'Reading analysis data
                    m_ParameterCounter = (m_JobCtrl.DataEndParam - m_JobCtrl.DataBeginParam) + 1
                    m_TimeStamp = DateTime.Now
                    m_JobCtrl.State = eStates.AnalysisDataRead
                    ReadParameter(m_JobCtrl.DataBeginParam)
                End If

            Case eStates.EmptySpectrumUpdateInProgress
                If (a_args.IntValue = 1) Or (a_args.IntValue = 2) Then
                    Timeout(eStates.EmptySpectrumReadTimeout, m_JobCtrl.RepeatTimeout)
                Else
                    'Reading empty spectrum
                    m_ParameterCounter = (m_JobCtrl.DataEndParam - m_JobCtrl.DataBeginParam) + 1
                    m_TimeStamp = DateTime.Now
                    m_JobCtrl.State = eStates.EmptySpectrumRead
                    ReadParameter(m_JobCtrl.DataBeginParam)
                End If

            Case eStates.AnalysisDataRead, _
                 eStates.EmptySpectrumRead
                ' The cancel flag is checked only between reads, so a cancel takes effect after
                ' the current reply.
                If m_JobCtrl.CancelJob Then
                    CancelJob(eJobFinishedReason.UserRequest)
                Else
                    For Each lArg In m_FunArgs
                        If lArg.CommunicationItem = a_args.Item Then
                            m_JobCtrl.DataString = m_JobCtrl.DataString & a_args.Value
                            m_ParameterCounter -= 1
                        End If
                    Next

                    If m_ParameterCounter > 0 Then
                        ' The next index is worked out from the counter. With DataBeginParam 3,
                        ' DataEndParam 12 and the counter dropping from 10 to 9, the next read is
                        ' argument 12 - 9 + 1 = 4.
                        ReadParameter((m_JobCtrl.DataEndParam - m_ParameterCounter) + 1)
                    Else
                        m_JobCtrl.State = eStates.NoAction
                        RaiseEvent JobFinished(eJobFinishedReason.Success)
                    End If
                End If

            Case eStates.EmptySpectrumActionInProgress
                ' The write job polls until the update argument reads 0; any other value waits
                ' RepeatTimeout and reads it again.
                If (a_args.IntValue <> 0) Then
                    Timeout(eStates.EmptySpectrumActionTimeout, m_JobCtrl.RepeatTimeout)
                Else
                    'Writing empty spectrum
                    m_ParameterCounter = (m_JobCtrl.DataEndParam - m_JobCtrl.DataBeginParam) + 1
                    m_TimeStamp = DateTime.Now
                    m_JobCtrl.State = eStates.EmptySpectrumWrite
                    ' The data writes use the chunks WriteEmptySpectrum stored in the arguments,
                    ' one argument per request.
                    WriteParameter(m_JobCtrl.DataBeginParam, m_FunArgs(m_JobCtrl.DataBeginParam).Value)
                End If

        End Select
    End Sub


    ''' <summary>
    ''' Advances the state machine on each completed write: it starts the timed waits, sends the
    ''' next data argument and finishes the write job.
    ''' </summary>
    Private Sub WriteAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Handles m_Comm.WriteAsyncEvent
        Dim lArg As IFunctionArgument
        Dim lOffset As Integer

        Select Case m_JobCtrl.State

            ' After the start value is written, the first poll is delayed by UpdateTimeout; later
            ' polls use RepeatTimeout.
            Case eStates.AnalysisStartUpdate
                'AnalysisDataUpdate
                Timeout(eStates.AnalysisTimeout, m_JobCtrl.UpdateTimeout)

            Case eStates.EmptySpectrumStartUpdateRead
                'EmptySpectrumDataUpdate -reading
                Timeout(eStates.EmptySpectrumReadTimeout, m_JobCtrl.UpdateTimeout)

            ' Reached after the final write of 3 to the update argument; that write completing
            ' ends the job with Success.
            Case eStates.EmptySpectrumStartUpdateWrite
                'EmptySpectrumDataUpdate -writing
                m_JobCtrl.State = eStates.NoAction
                RaiseEvent JobFinished(eJobFinishedReason.Success)

            Case eStates.EmptySpectrumWrite
                If m_JobCtrl.CancelJob Then
                    CancelJob(eJobFinishedReason.UserRequest)
                Else
                    ' The counter is decremented once per argument whose item matches the
                    ' completed write.
                    For Each lArg In m_FunArgs
                        If lArg.CommunicationItem = a_args.Item Then
                            m_ParameterCounter -= 1
                        End If
                    Next

                    If m_ParameterCounter > 0 Then
                        'Writing empty spectrum
                        lOffset = (m_JobCtrl.DataEndParam - m_ParameterCounter) + 1
                        ' Same index arithmetic as the sequential reads; with DataEndParam 12 and
                        ' 9 remaining, argument 4 is written next.
                        WriteParameter(lOffset, m_FunArgs(lOffset).Value)
                    Else
                        'Start update empty spectrum after write
                        m_JobCtrl.State = eStates.EmptySpectrumStartUpdateWrite
                        ' After the last data argument, 3 is written to the update argument; its
                        ' completion is handled in the EmptySpectrumStartUpdateWrite branch.
                        WriteParameter(m_JobCtrl.UpdateParam, (3).ToString)
                    End If
                End If

        End Select
    End Sub

#End Region

#Region "Other Events"

    ''' <summary>
    ''' Only the three Timeout states act here; each returns to its polling state and reads the
    ''' update argument again. An Elapsed arriving in any other state does nothing.
    ''' </summary>
    Private Sub TimeElapsed(ByVal a_Obj As Object, ByVal a_EventArgs As ElapsedEventArgs) Handles m_Timer.Elapsed
        m_Timer.Enabled = False
        Select Case m_JobCtrl.State
            Case eStates.AnalysisTimeout
                m_JobCtrl.State = eStates.AnalysisUpdateInProgress
                ReadParameter(m_JobCtrl.UpdateParam)

            Case eStates.EmptySpectrumReadTimeout
                m_JobCtrl.State = eStates.EmptySpectrumUpdateInProgress
                ReadParameter(m_JobCtrl.UpdateParam)

            Case eStates.EmptySpectrumActionTimeout
                m_JobCtrl.State = eStates.EmptySpectrumActionInProgress
                ReadParameter(m_JobCtrl.UpdateParam)
        End Select
    End Sub

#End Region

#Region "Upload functions"
    ''' <summary>
    ''' Reads every argument in the range in one group request. The returned values are stored into
    ''' the matching arguments, and JobFinished(Success) is raised when the counter reaches zero.
    ''' </summary>
    Public Sub UploadConfigData(ByVal aDataStartParam As Integer, ByVal aDataEndParam As Integer)
        Dim lParameterList() As String
        Dim lParameterCounter As Integer
        Dim I As Integer

        ' Initialize the task
        InitJob(aDataStartParam)

        ' Setup beginning and ending parameter of the sequence
        m_JobCtrl.DataBeginParam = aDataStartParam
        ' Arguments with an empty communication item are left out of the group read.
        m_JobCtrl.DataEndParam = aDataEndParam

        ' Build command array based on argument tags (only upload pending arguments)
        lParameterCounter = 0
        For I = m_JobCtrl.DataBeginParam To m_JobCtrl.DataEndParam
            ' Arguments with an empty communication item are left out, so the counter set by
            ' ReadParameters equals the number of items actually requested.
            If m_FunArgs(I).CommunicationItem <> "" Then
                ReDim Preserve lParameterList(lParameterCounter)
                lParameterList(lParameterCounter) = m_FunArgs(I).CommunicationItem
                lParameterCounter += 1
            End If
        Next I

        ' Sets the state to 'CompleteUpload' to inform read event callbacks
        ' that it should store results to the argument array

        m_JobCtrl.State = eStates.CompleteUpload
        ' The state is already CompleteUpload before the request goes out, so replies that arrive
        ' quickly are still routed to the upload branch.
        ReadParameters(lParameterList)
    End Sub
#End Region

End Class
