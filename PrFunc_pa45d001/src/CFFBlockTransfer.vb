' Runs block transfers of diagnosis data between the caller and the device through the
' communication object taken from the application environment, and parses the hex strings that
' result. Each job is a state machine. A public Read or Write method sets the parameter indices
' and timeouts in m_JobCtrl and sends the first request. After that, the read, write and error
' events of m_Comm and the one-shot timer move m_JobCtrl.State forward until JobFinished is
' raised. Init must run before any job, because the jobs index m_FunArgs and use m_Comm and
' m_Timer. Close cancels a running job and drops those references.
Imports System.Timers
Imports IKS.DTM.PrivateFunctions
Imports CAnsiCFormatter

Friend Class CFFBlockTransfer

    ''' <summary>
    ''' Colors the control and its progress bar after InitializeComponent has created them. The bar
    ''' and its percent label take the area background.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()

        Me.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_BACK_APP_AREA
        With ProgBar
            .PB_BackColor = Me.BackColor
            .PB_ForeColor = System.Drawing.Color.Blue
            .lblPercent.ForeColor = System.Drawing.Color.Black
            .lblPercent.BackColor = Me.BackColor
            .Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        End With
    End Sub

    'public property and methods
    Public ReadOnly Property ExtractedData() As String
        Get
            ' Holds the values that the read jobs append, in parameter order. InitJob resets it to
            ' empty, so it reflects only the latest job and can be partial while that job runs or
            ' after a cancel.
            Return m_JobCtrl.DataString
        End Get
    End Property
    Public ReadOnly Property IsInProgress() As Boolean
        Get
            ' True from the moment a public job method sets its first state until success or
            ' CancelJob puts the state back to NoAction.
            Return (m_JobCtrl.State <> eStates.NoAction)
        End Get
    End Property
    Public ReadOnly Property ActionStartTime() As DateTime
        Get
            ' Set when the data phase begins, after the device has finished its update, not when
            ' the job method was called.
            Return m_TimeStamp
        End Get
    End Property
    Public ReadOnly Property IFA() As IKS.DTM.PrivateFunctions.IFunctionArgument()
        Get
            Return m_FunArgs
        End Get
    End Property
    Public Property TransferText() As String
        Get
            Return lblInfo.Text
        End Get
        Set(ByVal aText As String)
            lblInfo.Text = aText
        End Set
    End Property
    ''' <summary>
    ''' A running job is cancelled first, so listeners still receive JobFinished with UserRequest.
    ''' The references are then cleared, so Init must run again before another job, because InitJob
    ''' indexes m_FunArgs.
    ''' </summary>
    Friend Function Close() As Boolean
        If m_JobCtrl.State <> eStates.NoAction Then
            CancelJob(eJobFinishedReason.UserRequest)
        End If
        If m_Comm IsNot Nothing Then
            m_Comm.closeConnection()
        End If
        m_FunArgs = Nothing
        m_AppEnv = Nothing
        m_Comm = Nothing
        m_Timer = Nothing
        Return True
    End Function
    Friend Function Init(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean
        ' Any exception returns False, for example from a Nothing a_env or a failing
        ' openConnection. Fields assigned before the failure keep their new values.
        Try
            m_FunArgs = a_args
            m_AppEnv = a_env
            m_Comm = a_env.Communication
            ' Assigning the WithEvents fields hooks up the Handles methods. AutoReset off makes
            ' every wait armed by Timeout fire exactly once.
            m_Timer = New System.Timers.Timer()
            m_Timer.AutoReset = False
            m_Timer.SynchronizingObject = Me
            m_Comm.openConnection(TValidateType.vtOpenConnection)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Layout relative to aEmptySpectrumOffset: +0 is the update flag, +3 to +12 are the ten data
    ''' blocks, and +14 and +15 are the first-wait and repeat-poll intervals. With offset 20, the
    ''' flag is 20, the data is 23 to 32 and the intervals come from 34 and 35. Writing 1 to the
    ''' flag starts the device update.
    ''' </summary>
    Public Function ReadEmptySpectrum(ByVal aEmptySpectrumOffset As Integer) As Boolean
        If Not InitJob(aEmptySpectrumOffset + 0) Then Return False

        m_JobCtrl.UpdateParam = aEmptySpectrumOffset + 0
        m_JobCtrl.DataBeginParam = aEmptySpectrumOffset + 3
        m_JobCtrl.DataEndParam = aEmptySpectrumOffset + 12

        ' These are millisecond intervals for the timer and must be positive, because
        ' Timer.Interval rejects zero or less.
        m_JobCtrl.UpdateTimeout = m_FunArgs(aEmptySpectrumOffset + 14).DoubleValue
        m_JobCtrl.RepeatTimeout = m_FunArgs(aEmptySpectrumOffset + 15).DoubleValue

        m_JobCtrl.State = eStates.EmptySpectrumStartUpdateRead
        WriteParameter(m_JobCtrl.UpdateParam, 1.ToString())
        Return True
    End Function
    Public Function WriteEmptySpectrum(ByVal aEmptySpectrumOffset As Integer, ByVal aESData As String) As Boolean
        Dim i, c As Integer
        Dim s As String

        If Not InitJob(aEmptySpectrumOffset + 0) Then Return False

        m_JobCtrl.UpdateParam = aEmptySpectrumOffset + 0
        m_JobCtrl.DataBeginParam = aEmptySpectrumOffset + 3
        m_JobCtrl.DataEndParam = aEmptySpectrumOffset + 12

        m_JobCtrl.UpdateTimeout = m_FunArgs(aEmptySpectrumOffset + 14).DoubleValue
        m_JobCtrl.RepeatTimeout = m_FunArgs(aEmptySpectrumOffset + 15).DoubleValue

        ' aESData is cut into 222-character pieces that become the values of the ten data
        ' parameters. For example, 500 characters give 222, 222 and 56, and the other seven blocks
        ' get empty strings. Text beyond 2220 characters is dropped. aESData must not be Nothing,
        ' since its Length is read.
        c = 0 'counter for transfered ED dara
        For i = m_JobCtrl.DataBeginParam To m_JobCtrl.DataEndParam
            If aESData.Length >= 222 Then
                s = aESData.Substring(0, 222)
                aESData = aESData.Remove(0, 222)
            Else
                s = aESData
                aESData = String.Empty
            End If
            m_FunArgs(i).Value = s
            c = c + 1
        Next

        ' Unlike the read jobs, this job starts by polling the update flag, and sending begins
        ' only once the flag reads 0.
        m_JobCtrl.State = eStates.EmptySpectrumActionInProgress
        ReadParameter(m_JobCtrl.UpdateParam)
        Return True
    End Function

    ''' <summary>
    ''' Analysis layout: +0 is the update flag, +1 to +11 are the eleven data parameters, and +12
    ''' and +13 are the intervals, two positions closer than in the empty-spectrum layout.
    ''' </summary>
    Public Function ReadAnalysisData(ByVal aAnalysisDataOffset As Integer) As Boolean
        If Not InitJob(aAnalysisDataOffset + 0) Then Return False

        m_JobCtrl.UpdateParam = aAnalysisDataOffset + 0
        m_JobCtrl.DataBeginParam = aAnalysisDataOffset + 1
        m_JobCtrl.DataEndParam = aAnalysisDataOffset + 11

        m_JobCtrl.UpdateTimeout = m_FunArgs(aAnalysisDataOffset + 12).DoubleValue
        m_JobCtrl.RepeatTimeout = m_FunArgs(aAnalysisDataOffset + 13).DoubleValue

        m_JobCtrl.State = eStates.AnalysisStartUpdate
        WriteParameter(m_JobCtrl.UpdateParam, 1.ToString())
        Return True
    End Function

    ''' <summary>
    ''' Fills a_ArrB with one byte per two characters of a_Src, ignoring an odd last character, then
    ''' reverses the byte order of each 2- or 4-byte field in place. The 452-character minimum
    ''' supplies the 226 bytes that the fixed swaps reach, up to index 225.
    ''' </summary>
    Public Function GetAD(ByRef a_ArrB() As Byte, ByVal a_Src As String) As Boolean
        Dim i, u As Integer

        If a_Src Is Nothing Then Return False '1 - krok
        If a_Src.Length < 452 Then Return False

        'Formating data
        u = a_Src.Length \ 2
        ReDim a_ArrB(u - 1)


        ' A False result from m_RC.FromHex stops with False and leaves a_ArrB only partly filled.
        For i = 0 To u - 1
            If m_RC.FromHex(a_ArrB(i), a_Src, i * 2) = False Then Return False 'zmena (ulo³ki sa nemen¨)
        Next i

        'konverzia ulo¾iek
        For i = 0 To 5
            System.Array.Reverse(a_ArrB, 2 * i, 2) '12 byte
        Next i

        System.Array.Reverse(a_ArrB, 12, 4)

        ' Bytes 30 and 31 lie between this group (16 to 29) and the next one (32 to 87), so they
        ' keep their order.
        For i = 0 To 6
            System.Array.Reverse(a_ArrB, 16 + 2 * i, 2) '14 byte
        Next i

        For i = 0 To 27
            System.Array.Reverse(a_ArrB, 32 + 2 * i, 2) '56 byte
        Next i

        For i = 0 To 18
            System.Array.Reverse(a_ArrB, 88 + 4 * i, 4) '76 byte
        Next i

        For i = 0 To 9
            System.Array.Reverse(a_ArrB, 164 + 2 * i, 2) '20 byte
        Next i

        For i = 0 To 2
            System.Array.Reverse(a_ArrB, 184 + 4 * i, 4) '12 byte
        Next i

        System.Array.Reverse(a_ArrB, 196, 2)

        System.Array.Reverse(a_ArrB, 198, 4)

        For i = 0 To 3
            System.Array.Reverse(a_ArrB, 202 + 2 * i, 2) '8 byte
        Next i

        For i = 0 To 3
            System.Array.Reverse(a_ArrB, 210 + 4 * i, 4) '16 byte
        Next i

        'konverzia anal¦za
        '***********************************************************************************************************
        '                      konverzia anal¦za

        'zadefinovanie pocia  anal¦za

        Dim PocAn As Integer 'zmena

        ' Read only after the swaps above, so bytes 2 and 3 are already reordered. The value is
        ' the byte offset of four more 2-byte fields, and 65535 marks them as absent.
        PocAn = System.BitConverter.ToUInt16(a_ArrB, 2) 'zmena
        If PocAn <> 65535 Then
            ' These fields are swapped only when the array extends past them. With 300 at offset 2
            ' and 400 bytes, bytes 300 to 307 are swapped; with 395 bytes, nothing is.
            If u > PocAn + 8 Then
                For i = 0 To 3
                    System.Array.Reverse(a_ArrB, PocAn + 2 * i, 2) '8 byte
                Next i
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Skips the first four bytes (eight characters) and returns the rest with no reordering. For
    ''' example, 48 characters give 24 bytes, of which the last 20 are returned.
    ''' </summary>
    Public Function GetES(ByRef a_ArrB() As Byte, ByVal a_Src As String) As Boolean
        Dim i, u As Integer

        If a_Src Is Nothing Then Return False
        If a_Src.Length < 48 Then Return False

        'Formating data
        u = a_Src.Length \ 2 - 4
        ReDim a_ArrB(u - 1)


        For i = 0 To u - 1
            If m_RC.FromHex(a_ArrB(i), a_Src, (i + 4) * 2) = False Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' Positions passed to m_RC are string indices, two characters per byte as the length checks
    ''' assume, so the 24-byte header spans characters 0 to 47 and the spectrum starts at 48.
    ''' a_ES_Out is assigned only when the result is ES_Correct. A Nothing a_Src fails on its
    ''' Length.
    ''' </summary>
    Public Function GetES(ByRef a_ES_Out As T_EmptySpectrum, ByVal a_Src As String) As eESDataTest
        Dim locES As T_EmptySpectrum

        If a_Src.Length < 48 Then Return eESDataTest.ES_WrongLengthOfString

        'empty spectrum header
        locES.Header.TotalSize = m_RC.GetIntegerFromUint16(a_Src, 0)
        m_RC.FromHex(locES.Header.Type, a_Src, 1 * 3 * 2)
        locES.Header.PointsNum = m_RC.GetIntegerFromUint16(a_Src, 40)
        locES.Header.SpectrumSize = m_RC.GetIntegerFromUint16(a_Src, 44)

        'test the spectrum header
        If locES.Header.TotalSize <> locES.Header.SpectrumSize + 24 Then Return eESDataTest.ES_WrongLengthOfString
        ' TotalSize must equal SpectrumSize plus the 24 header bytes, and a mismatch reports the
        ' same code as a too-short string. PointsNum must be 0 or a power of two from 64 to 1024.
        If locES.Header.PointsNum <> 0 And _
           locES.Header.PointsNum <> 64 And _
           locES.Header.PointsNum <> 128 And _
           locES.Header.PointsNum <> 256 And _
           locES.Header.PointsNum <> 512 And _
           locES.Header.PointsNum <> 1024 Then Return eESDataTest.ES_WrongPointsNum

        Dim locSpectrumSize As Integer
        ' Type 0 takes 2 bytes per point and type 1 takes 4, so with 256 points SpectrumSize must
        ' be 512 or 1024.
        Select Case locES.Header.Type
            Case 0 : locSpectrumSize = locES.Header.PointsNum * 2
            Case 1 : locSpectrumSize = locES.Header.PointsNum * 4
            Case Else : Return eESDataTest.ES_WrongSpectrumType
        End Select
        If locSpectrumSize <> locES.Header.SpectrumSize Then Return eESDataTest.ES_WrongSpectrumSize

        'test the string size
        Dim locDataCounter As Integer = a_Src.Length \ 2 - 24
        ' The data after the header is Length \ 2 - 24 bytes. Type 0 with 256 points therefore
        ' needs at least 1072 characters, and any extra is ignored.
        If locDataCounter < locES.Header.SpectrumSize Then Return eESDataTest.ES_WrongDataSize

        ' Tested only after the consistency checks, so an empty spectrum still needs a valid
        ' header (SpectrumSize 0, TotalSize 24) to report ES_NotExist.
        If locES.Header.PointsNum = 0 Then Return eESDataTest.ES_NotExist

        m_RC.FromHex(locES.Header.Source, a_Src, 1 * 2 * 2)
        m_RC.FromHex(locES.Header.Recording, a_Src, 2 * 2 * 2)
        m_RC.FromHex(locES.Header.Gain, a_Src, 5 * 2)
        locES.Header.SpectraOptions = m_RC.GetIntegerFromUint16(a_Src, 3 * 2 * 2)
        locES.Header.Range = m_RC.GetIntegerFromUint16(a_Src, 4 * 2 * 2)
        m_RC.FromHex(locES.Header.DistanceMin, a_Src, 6 * 2 * 2, 0)
        m_RC.FromHex(locES.Header.DistanceMax, a_Src, 8 * 2 * 2, 0)

        'spectrum
        ReDim locES.ES_Data(locES.Header.SpectrumSize \ 2 - 1)

        ' locSpectrumSize was already checked, so it is reused here as the element index. Each
        ' element takes 4 characters, so type 1 yields twice as many elements as points (512 for
        ' 256), read as signed rather than unsigned.
        For locSpectrumSize = 0 To locES.ES_Data.Length - 1
            Select Case locES.Header.Type
                Case 0 : locES.ES_Data(locSpectrumSize) = m_RC.GetIntegerFromUint16(a_Src, 48 + locSpectrumSize * 4)
                Case 1 : locES.ES_Data(locSpectrumSize) = m_RC.GetIntegerFromInt16(a_Src, 48 + locSpectrumSize * 4)
            End Select
        Next

        'Return the data
        a_ES_Out = locES
        Return eESDataTest.ES_Correct
    End Function

    'private memebers
    Private m_RC As New CRawConv
    Private m_TimeStamp As DateTime 'stores the start of communication
    ''' <summary>
    ''' Number of data parameters still to transfer in the current job. The next index to send is
    ''' DataEndParam - m_ParameterCounter + 1.
    ''' </summary>
    Private m_ParameterCounter As Integer
    ''' <summary>
    ''' All state of the one job that can run at a time. Because it is a structure held in this
    ''' field, the handlers change its members in place.
    ''' </summary>
    Private m_JobCtrl As T_TASK_CONTROL
    Private m_FunArgs() As IFunctionArgument
    Private m_AppEnv As IKS.DTM.PrivateFunctions.IAppEnvironment
    Private WithEvents m_Comm As ICommunication
    Private WithEvents m_Timer As System.Timers.Timer

    ''' <summary>
    ''' Each send helper reopens the connection before its request. On any exception it shows a
    ''' message and ends the job with ConnectionBroken, which raises JobFinished. The reply arrives
    ''' through ReadAsyncEvent or ErrorAsyncEvent.
    ''' </summary>
    Private Sub ReadParameter(ByVal aArgIndex As Integer)
        Try
            If m_JobCtrl.CancelJob = True Then
                Exit Sub
            End If
            m_Comm.openConnection(TValidateType.vtOpenConnection)
            m_Comm.readAsync(m_FunArgs(aArgIndex).CommunicationItem)
        Catch ex As Exception
            m_AppEnv.ShowMessage("Error reading parameter" + vbCrLf + ex.Message, "Read Request", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning, Windows.Forms.MessageBoxDefaultButton.Button1)
            CancelJob(eJobFinishedReason.ConnectionBroken)
        End Try
    End Sub
    ''' <summary>
    ''' Group form: presets the remaining counter and the progress bar from the item count, then
    ''' sends all the items in one request.
    ''' </summary>
    Private Sub ReadParameters(ByVal aCommItems() As String)
        Try
            If m_JobCtrl.CancelJob = True Then
                Exit Sub
            End If
            m_ParameterCounter = aCommItems.Length
            ProgBar.SetValue(0, 0, aCommItems.Length)
            m_Comm.openConnection(TValidateType.vtOpenConnection)
            m_Comm.readAsyncGroup(aCommItems)
        Catch ex As Exception
            m_AppEnv.ShowMessage("Error reading parameters" + vbCrLf + ex.Message, "Read Request", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning, Windows.Forms.MessageBoxDefaultButton.Button1)
            CancelJob(eJobFinishedReason.ConnectionBroken)
        End Try
    End Sub

    Private Sub WriteParameter(ByVal aArgIndex As Integer, ByVal aArgValue As String)
        Try
            If m_JobCtrl.CancelJob = True Then
                Exit Sub
            End If
            m_Comm.openConnection(TValidateType.vtOpenConnection)
            m_Comm.writeAsync(m_FunArgs(aArgIndex).CommunicationItem, aArgValue)
        Catch ex As Exception
            m_AppEnv.ShowMessage("Error writing parameter" + vbCrLf + ex.Message, "Write Request", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning, Windows.Forms.MessageBoxDefaultButton.Button1)
            CancelJob(eJobFinishedReason.ConnectionBroken)
        End Try
    End Sub
    Private Sub WriteParameters(ByVal aCommItems() As String, ByVal aArgValues() As String)
        Try
            If m_JobCtrl.CancelJob = True Then
                Exit Sub
            End If
            m_ParameterCounter = aCommItems.Length
            ProgBar.SetValue(0, 0, aCommItems.Length)
            m_Comm.openConnection(TValidateType.vtOpenConnection)
            m_Comm.writeAsyncGroup(aCommItems, aArgValues)
        Catch ex As Exception
            m_AppEnv.ShowMessage("Error writing parameters" + vbCrLf + ex.Message, "Write Request", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning, Windows.Forms.MessageBoxDefaultButton.Button1)
            CancelJob(eJobFinishedReason.ConnectionBroken)
        End Try
    End Sub

    Private Function InitJob(ByVal aVerificationCommItem As Integer) As Boolean
        ' Only the update parameter's communication item is checked. The public callers return False
        ' without starting the job when this returns False.
        If (m_FunArgs(aVerificationCommItem).CommunicationItem = "") Then
            m_AppEnv.ShowMessage("Device is not connected", "Diagnosis Data Transfer", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning, Windows.Forms.MessageBoxDefaultButton.Button1)
            Return False
        End If

        ' Clears the flags and the collected data left by an earlier or cancelled job. The caller
        ' sets the real start state afterwards.
        m_JobCtrl.CancelJob = False
        m_JobCtrl.TaskFailed = False
        m_JobCtrl.State = eStates.NoAction
        m_JobCtrl.DataString = ""

        ProgBar.SetValue(0, 0, 100)

        Return True
    End Function
    Public Sub TerminateJob()
        ' Cancelling takes effect when the next read, write or error event arrives or the timer
        ' between polls fires. Until then the send helpers skip their requests while the flag is set.
        m_JobCtrl.CancelJob = True
    End Sub
    ''' <summary>
    ''' Ends the job as failed. The state goes to NoAction, so a reply still arriving matches no
    ''' case in the handlers, and pending requests are aborted. The cancel flag is cleared so the
    ''' send helpers work for the next job. JobFinished is raised even for UserRequest.
    ''' </summary>
    Public Sub CancelJob(ByVal a_reason As eJobFinishedReason)
        m_JobCtrl.TaskFailed = True
        m_JobCtrl.FinishReason = a_reason
        m_JobCtrl.State = eStates.NoAction
        m_JobCtrl.CancelJob = False
        If m_Comm IsNot Nothing Then
            m_Comm.abortAllAsync()
        End If
        RaiseEvent JobFinished(m_JobCtrl.FinishReason)
    End Sub
    ''' <summary>
    ''' Stops and re-arms the one-shot timer with the state that TimeElapsed will act on.
    ''' </summary>
    Private Sub Timeout(ByVal aNewState As eStates, ByVal aInterval As Double)
        m_Timer.Enabled = False
        m_JobCtrl.State = aNewState
        m_Timer.Interval = aInterval
        m_Timer.Enabled = True
    End Sub

    Friend Event JobFinished(ByVal a_Reason As eJobFinishedReason)

    ''' <summary>
    ''' A raw-data reply with a missing or empty response code, or one whose first element is zero,
    ''' counts as a lost connection. Otherwise the reason depends on the step: the first flag write
    ''' gives StartUpdateFailed, a flag poll gives WaitUpdateFailed, and a data transfer gives
    ''' TranfserError. An error during a timer wait state matches no case.
    ''' </summary>
    Private Sub ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Handles m_Comm.ErrorAsyncEvent
        If m_JobCtrl.CancelJob = True Then
            CancelJob(eJobFinishedReason.UserRequest)
            Exit Sub
        End If

        Try
            'raw data handler
            If a_args.ResponseCodeClass = TResponseCodeClass.rccRawData Then
                If a_args.ResponseCode Is Nothing Then
                    'possible problem with connection to setup software. Close current task.
                    CancelJob(eJobFinishedReason.ConnectionBroken)
                    Exit Sub
                End If
                If a_args.ResponseCode.Length = 0 Then
                    'possible problem with connection to setup software. Close current task.
                    CancelJob(eJobFinishedReason.ConnectionBroken)
                    Exit Sub
                End If
                If a_args.ResponseCode(0) = 0 Then
                    'possible problem with connection to setup software. Close current task.
                    CancelJob(eJobFinishedReason.ConnectionBroken)
                    Exit Sub
                End If
            End If

            Select Case m_JobCtrl.State
                Case eStates.CompleteUpload
                    ' Success is raised only when no items remain; otherwise the error changes
                    ' nothing.
                    If m_ParameterCounter = 0 Then
                        m_JobCtrl.State = eStates.NoAction
                        RaiseEvent JobFinished(eJobFinishedReason.Success)
                    End If
                Case eStates.RaiseJobFinishEvent
                    CancelJob(eJobFinishedReason.TranfserError)
                Case eStates.AnalysisStartUpdate, eStates.EmptySpectrumStartUpdateRead, eStates.EmptySpectrumStartUpdateWrite
                    'complete upload status equals to start read status at first step
                    CancelJob(eJobFinishedReason.StartUpdateFailed)
                Case eStates.AnalysisUpdateInProgress, eStates.EmptySpectrumUpdateInProgress, eStates.EmptySpectrumActionInProgress
                    'complete upload status equals to read status at intermediate steps
                    CancelJob(eJobFinishedReason.WaitUpdateFailed)
                Case eStates.AnalysisDataRead, eStates.EmptySpectrumRead, eStates.EmptySpectrumWrite
                    CancelJob(eJobFinishedReason.TranfserError)
            End Select
        Catch ex As Exception

        End Try
    End Sub
    Private Sub ReadAsyncEvent(ByVal a_args As IReadItemEventArgs) Handles m_Comm.ReadAsyncEvent
        If m_JobCtrl.CancelJob = True Then
            CancelJob(eJobFinishedReason.UserRequest)
            Exit Sub
        End If
        Select Case m_JobCtrl.State
            Case eStates.RaiseJobFinishEvent
                m_JobCtrl.State = eStates.NoAction
                RaiseEvent JobFinished(m_JobCtrl.FinishReason)
            Case eStates.AnalysisUpdateInProgress '.Update
                ' The device answers 1 or 2 while its update is still running, so the flag is
                ' polled again after RepeatTimeout. Any other value starts reading the data
                ' parameters at DataBeginParam.
                If a_args.IntValue = 1 Or _
                   a_args.IntValue = 2 Then
                    Timeout(eStates.AnalysisTimeout, m_JobCtrl.RepeatTimeout)
                Else
                    m_ParameterCounter = m_JobCtrl.DataEndParam - m_JobCtrl.DataBeginParam + 1
                    ProgBar.SetValue(0, 0, m_ParameterCounter)
                    m_TimeStamp = Now()
                    m_JobCtrl.State = eStates.AnalysisDataRead
                    ReadParameter(m_JobCtrl.DataBeginParam)
                End If
            Case eStates.EmptySpectrumUpdateInProgress
                If a_args.IntValue = 1 Or _
                   a_args.IntValue = 2 Then
                    Timeout(eStates.EmptySpectrumReadTimeout, m_JobCtrl.RepeatTimeout)
                Else
                    m_ParameterCounter = m_JobCtrl.DataEndParam - m_JobCtrl.DataBeginParam + 1
                    ProgBar.SetValue(0, 0, m_ParameterCounter)
                    m_TimeStamp = Now()
                    m_JobCtrl.State = eStates.EmptySpectrumRead
                    ReadParameter(m_JobCtrl.DataBeginParam)
                End If

            Case eStates.AnalysisDataRead, eStates.EmptySpectrumRead
                'check if the answer is correct
                If m_JobCtrl.CancelJob = True Then
                    CancelJob(eJobFinishedReason.UserRequest)
                    Exit Sub
                End If
                Dim TmpIFA As IFunctionArgument
                ' For each argument whose communication item matches the reply, the value is
                ' appended and the counter drops by one. With DataBeginParam 1 and DataEndParam
                ' 11, the counter goes from 11 to 10, and the next read index is 11 - 10 + 1 = 2.
                For Each TmpIFA In m_FunArgs
                    If TmpIFA.CommunicationItem = a_args.Item Then
                        m_JobCtrl.DataString = m_JobCtrl.DataString + a_args.Value
                        m_ParameterCounter = m_ParameterCounter - 1
                        ProgBar.SetValue(ProgBar.Value + 1)
                    End If
                Next
                If m_ParameterCounter > 0 Then
                    'there are more parameters to be read (returns the index of the first communication item)
                    ReadParameter(m_JobCtrl.DataEndParam - m_ParameterCounter + 1)
                Else
                    'all parameters were read
                    m_JobCtrl.State = eStates.NoAction
                    RaiseEvent JobFinished(eJobFinishedReason.Success)
                End If
            Case eStates.EmptySpectrumActionInProgress
                ' For the upload, the flag must read 0 before sending, and any other value polls
                ' again after RepeatTimeout. Sending starts at DataBeginParam, and later indices
                ' follow from the counter as for reads.
                If a_args.IntValue <> 0 Then
                    Timeout(eStates.EmptySpectrumActionTimeout, m_JobCtrl.RepeatTimeout)
                Else
                    m_ParameterCounter = m_JobCtrl.DataEndParam - m_JobCtrl.DataBeginParam + 1
                    ProgBar.SetValue(0, 0, m_ParameterCounter)
                    m_TimeStamp = Now()
                    m_JobCtrl.State = eStates.EmptySpectrumWrite
                    WriteParameter(m_JobCtrl.DataBeginParam, m_FunArgs(m_JobCtrl.DataBeginParam).Value)
                End If
        End Select
    End Sub
    Private Sub WriteAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Handles m_Comm.WriteAsyncEvent
        Dim TmpIFA As IFunctionArgument

        Select Case m_JobCtrl.State
            ' Confirms that 1 was written to the flag, so the first poll waits UpdateTimeout.
            Case eStates.AnalysisStartUpdate
                Timeout(eStates.AnalysisTimeout, m_JobCtrl.UpdateTimeout)
            Case eStates.EmptySpectrumStartUpdateRead
                Timeout(eStates.EmptySpectrumReadTimeout, m_JobCtrl.UpdateTimeout)
            Case eStates.EmptySpectrumStartUpdateWrite
                ' Reached when the write of 3 to the flag, sent after the last data block, is
                ' confirmed.
                m_JobCtrl.State = eStates.NoAction
                RaiseEvent JobFinished(eJobFinishedReason.Success)
            Case eStates.EmptySpectrumWrite
                If m_JobCtrl.CancelJob = True Then
                    CancelJob(eJobFinishedReason.UserRequest)
                    Exit Sub
                End If

                Dim iIndex As Integer

                For Each TmpIFA In m_FunArgs
                    If TmpIFA.CommunicationItem = a_args.Item Then
                        m_ParameterCounter = m_ParameterCounter - 1
                        ProgBar.SetValue(ProgBar.Value + 1)
                    End If
                Next

                If m_ParameterCounter > 0 Then
                    iIndex = m_JobCtrl.DataEndParam - m_ParameterCounter + 1
                    WriteParameter(iIndex, m_FunArgs(iIndex).Value)
                Else
                    ' All blocks are written, so 3 is written to the update flag, and its
                    ' confirmation ends the job with Success.
                    m_JobCtrl.State = eStates.EmptySpectrumStartUpdateWrite
                    WriteParameter(m_JobCtrl.UpdateParam, 3.ToString())
                End If

        End Select
    End Sub
    Private Sub TimeElapsed(ByVal a_Obj As Object, ByVal a_EventArgs As ElapsedEventArgs) Handles m_Timer.Elapsed
        ' Elapsed runs on the control's thread once its handle exists (SynchronizingObject).
        m_Timer.Enabled = False
        If m_JobCtrl.CancelJob = True Then
            CancelJob(eJobFinishedReason.UserRequest)
            Exit Sub
        End If
        ' Each wait state returns to its polling state and rereads the update flag, and the reply
        ' is handled in ReadAsyncEvent.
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

    ''' <summary>
    ''' ES_NotExist means a consistent header with zero points. Every other value except ES_Correct
    ''' names the first check that failed.
    ''' </summary>
    Friend Enum eESDataTest
        ES_Correct = 0
        ES_NotExist
        ES_WrongPointsNum
        ES_WrongSpectrumSize
        ES_WrongDataSize
        ES_WrongLengthOfString
        ES_WrongSpectrumType
    End Enum

    Friend Structure T_EmptySpectrum
        Dim Header As T_EmptySpectrumHeader
        Dim ES_Data() As Integer
    End Structure
    
    Friend Structure T_EmptySpectrumHeader
        Dim TotalSize As Integer
        Dim Source As Byte
        Dim Type As Byte                'data format(0-U16 from integer, 1-I16 from floating point number)
        Dim Recording As Byte
        Dim Gain As Byte
        Dim SpectraOptions As Integer   'spectra options
        Dim Range As Single
        Dim DistanceMin As Single
        Dim DistanceMax As Single
        Dim PointsNum As Integer        'number of Data elements (0-none, 64 , 128 , 256 , 512 , 1024)
        Dim SpectrumSize As Integer
    End Structure

    Friend Enum eJobFinishedReason
        Success = 0
        StartUpdateFailed
        WaitUpdateFailed
        TranfserError
        UserRequest
        ConnectionBroken
    End Enum
    ''' <summary>
    ''' The read jobs go from step 2 back to step 3 and the upload goes from step 2 back to step 1
    ''' until the device flag changes, then each continues in step order.
    ''' </summary>
    Private Enum eStates
        NoAction = 0

        '4 states for analysis download
        AnalysisStartUpdate     'step 1
        AnalysisTimeout         'step 2
        AnalysisUpdateInProgress   'step 3
        AnalysisDataRead        'step 4

        '4 states for empty spectrum download
        EmptySpectrumStartUpdateRead   'step 1
        EmptySpectrumReadTimeout       'step 2
        EmptySpectrumUpdateInProgress  'step 3
        EmptySpectrumRead              'step 4

        '4 states for empty spectrum upload
        EmptySpectrumActionInProgress 'step 1
        EmptySpectrumActionTimeout    'step 2
        EmptySpectrumWrite            'step 3
        EmptySpectrumStartUpdateWrite  'step 4

        'common states
        CompleteUpload
        RaiseJobFinishEvent
    End Enum
    ''' <summary>
    ''' UpdateParam, DataBeginParam and DataEndParam are indices into m_FunArgs set by the public
    ''' job methods. UpdateTimeout and RepeatTimeout are the millisecond intervals passed to
    ''' Timeout.
    ''' </summary>
    Private Structure T_TASK_CONTROL
        Dim CancelJob As Boolean
        Dim TaskFailed As Boolean
        Dim FinishReason As eJobFinishedReason
        Dim State As eStates
        Dim DataString As String
        Dim UpdateParam As Integer
        Dim DataBeginParam As Integer
        Dim DataEndParam As Integer
        Dim UpdateTimeout As Double
        Dim RepeatTimeout As Double
    End Structure

End Class
