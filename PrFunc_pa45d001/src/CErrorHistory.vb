' Shows a device's error history as a grid, with one row per error, its counter, and a timestamp
' worked out from a "seconds ago" value. The function arguments are read by position: service
' access, the reset item, the error count, then one counter per error, then one timestamp per
' error. A read or a reset opens a connection and hands argument lists to the base class's
' ReadFromDevice or WriteToDevice. The base class's completion and error events then drive m_State
' and m_CommAction. A successful reset is followed by a re-read on the same connection, and the
' connection closes only when that read finishes or any step fails.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Resources
Imports JALDETO.GUI
Imports JALDETO.GUI.Controls
Imports JALDETO.MIDETRA.DTM.Communication
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input

Imports MIDETRA.UTI.VB
Imports MIDETRA.UTI.CTypeUtils
Imports MIDETRA.DTM
Imports IKS.DTM.PrivateFunctions
Imports MIDETRA.DTM.DataModel


Imports PrFunc_pa45d001.GeneralUse
Imports PrFunc_pa45d001.OW5200

Public Class CErrorHistory
	Inherits CJaldetoAuxPrivateGUIComm

	'=============================================================================
	Private Enum eStates
		'=============================================================================

		NoAction
		''' <summary>
		''' Also used while the re-read that follows a successful reset is running.
		''' </summary>
		ReadData_InProgress
		WriteData_InProgress

	End Enum

	Private Enum eCommTransAction
		'=============================================================================

		NoAction
		''' <summary>
		''' Records which transaction is pending, so that OperationWithDevice_Success knows whether
		''' to finish or chain a read.
		''' </summary>
		ReadErrorHistory
		ResetErrorRecords

	End Enum

	'=============================================================================
#Region "Class constants"
	'=============================================================================
	Private Const C_ServiceAccess As Integer = 0
	''' <summary>
	''' These are argument indexes into FunctionArguments and a_args, not values.
	''' </summary>
	Private Const C_ErrorHist_ResetErrRecords As Integer = 1
	Private Const C_ErrorHist_Count As Integer = 2
	''' <summary>
	''' Stays 0 until PrivateInit reads argument 2. Until then the loops in SetLanguage and
	''' UpdateFlexGrid do nothing, as when the parameterless designer constructor is used.
	''' </summary>
	Private m_ErrorHist_Count As Integer = 0
	Private Const C_ErrorHist_Counters As Integer = 3
	''' <summary>
	''' Recomputed in PrivateInit. For example, with a count of 4 the counters are at indexes 3 to 6
	''' and the timestamps start at 7, running to 10.
	''' </summary>
	Private m_ErrorHist_Timestamps_Start As Integer = 3
#End Region

	'=============================================================================
#Region "Private variables"
	'=============================================================================

	Private m_State As eStates
	Private m_CommAction As eCommTransAction
	''' <summary>
	''' Set only when this panel opened the connection itself, so OpenConnection and CloseConnection
	''' never open or close it twice.
	''' </summary>
	Private m_IsConnectionOpened As Boolean
	''' <summary>
	''' Combined width of the counter and timestamp columns, taken before any resize;
	''' FlexGrid_Resize gives whatever width remains to column 0.
	''' </summary>
	Private m_InitWidth2and3Cols As Integer

#End Region

	'=============================================================================
#Region "Constructors / destructors"
	'=============================================================================
	Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
		'=============================================================================
		MyBase.New(a_args, a_env)

		'*** This call is required by the Windows Form Designer. ***
		InitializeComponent()
		'*** Add any initialization after the InitializeComponent() call ***

		PrivateInit(a_args, a_env)
	End Sub
	'=============================================================================
	Public Sub New()
		'=============================================================================

		'*** This call is required by the Windows Form Designer. ***
		InitializeComponent()
		'*** Add any initialization after the InitializeComponent() call ***

	End Sub
#End Region

	'=============================================================================
#Region "Private & Protected methods"
	'=============================================================================

	'=============================================================================
	Public Overrides Function Close() As Boolean
		'=============================================================================
		CloseConnection()

		' The connection is closed first, so it does not stay open once the panel is disposed.
		Call Dispose(True)
		Return MyBase.Close
	End Function

	'=============================================================================
	Public Overrides Sub SetLanguage(ByVal a_lng As String)
		'=============================================================================
		Try
			MyBase.SetLanguage(a_lng)

			With Me.Translator
				lblHeader.Text = "  " & .GetEntry("ErrorHist_Header")
				btnUpdate.Text = .GetEntry("btn_Update")
				' The reset button's caption comes from the reset argument's name, not from the
				' dictionary.
				btnResetErrRec.Text = Me.FunctionArguments(C_ErrorHist_ResetErrRecords).Name

				FG_Std(0, 0) = .GetEntry("ErrorHist_colError")
				FG_Std(0, 1) = .GetEntry("ErrorHist_colCounter")
				FG_Std(0, 2) = .GetEntry("ErrorHist_colTimestamp")

				' Grid row idx + 1 because row 0 holds the headers; each row is labelled with the
				' matching counter argument's name.
				For idx As Integer = 0 To m_ErrorHist_Count - 1
					FG_Std(idx + 1, 0) = Me.FunctionArguments(C_ErrorHist_Counters + idx).Name
				Next
			End With

		Catch ex As Exception
			CUtils.ShowException(System.Reflection.MethodBase.GetCurrentMethod(), ex, Me.AppEnvironment)
		End Try
	End Sub
#End Region

	'=============================================================================
#Region "Private methods"
	'=============================================================================

	'=============================================================================
	Private Sub PrivateInit(ByVal a_args() As IFunctionArgument, _
							ByVal a_env As IAppEnvironment)
		'=============================================================================

		m_InitWidth2and3Cols = FG_Std.Cols(1).Width + FG_Std.Cols(2).Width

		' Both buttons depend on the reset argument having a communication item, even the update
		' button. m_State still holds its default NoAction at this point.
		SetButtonState(a_args(C_ErrorHist_ResetErrRecords).CommunicationItem <> "")

		m_ErrorHist_Count = a_args(C_ErrorHist_Count).IntValue
		m_ErrorHist_Timestamps_Start = C_ErrorHist_Counters + m_ErrorHist_Count

		For idx As Integer = 0 To m_ErrorHist_Count - 1
			FG_Std.Rows.Add()
		Next

		' Covers rows 1 to count across every data column; the style is copied from cell (1,1)
		' with centred text and is added under the name "Gray".
		Dim rng As CellRange = FG_Std.GetCellRange(1, 1, m_ErrorHist_Count, FG_Std.Cols.Count - 1)
		Dim style As CellStyle = FG_Std.Styles.Add("Gray", FG_Std.GetCellStyle(1, 1))
		style.TextAlign = TextAlignEnum.CenterCenter
		rng.Style = style

		'Register package specific dictionary file to handle texts - if not done, the parent dictionary is taken
		Me.Translator.AddDictionaryFile("PrFunc_pa45d001")
		Me.Translator.AddDictionaryFile("DTMDataModel")

		lblHeader.BackColor = CStyleGuideColors.COLOR_NAVIGATION
		lblFooter.BackColor = CStyleGuideColors.COLOR_NAVIGATION
		btnUpdate.BackColor = CStyleGuideColors.COLOR_NAVIGATION
		btnResetErrRec.BackColor = CStyleGuideColors.COLOR_NAVIGATION

		SetLanguage(a_env.Language)

		' With a service access communication item, a read starts at once through the same path as
		' the update button. If the connection cannot open there, the state fields keep their
		' defaults.
		If a_args(C_ServiceAccess).CommunicationItem <> "" Then
			btnUpdate_Click(btnUpdate, System.EventArgs.Empty)
		Else
			m_State = eStates.NoAction
			m_CommAction = eCommTransAction.NoAction
		End If

		' Fills the grid from the values the arguments hold now. The grid is filled again when a
		' read completes.
		UpdateGUI()
		UpdateFlexGrid(FG_Std, a_args)
	End Sub

	'=============================================================================
	Private Sub UpdateFlexGrid(ByVal a_FG As C1FlexGrid, _
					ByVal a_args() As IFunctionArgument)
		'=============================================================================

		For idx As Integer = 0 To m_ErrorHist_Count - 1
			' Counters are written as plain integers into column 1.
			a_FG(idx + 1, 1) = a_args(C_ErrorHist_Counters + idx).IntValue
		Next

		Dim datestr As String
		Dim secs As Integer
		Dim date_ As Date
		For idx As Integer = 0 To m_ErrorHist_Count - 1
			' The value is the number of seconds before now. For example, 3600 read at 10:30 gives
			' 09:30, shown as the "Today" entry plus the time. The same 3600 read at 00:30 gives
			' the previous day's short date. A value of zero or less leaves the cell blank.
			secs = a_args(m_ErrorHist_Timestamps_Start + idx).IntValue
			If secs > 0 Then
				date_ = Date.Now
				date_ = date_.AddSeconds(-secs)
				If date_.Date = Now.Date Then
					datestr = Me.Translator.GetEntry("ErrorHist_Today")
				Else
					datestr = date_.ToShortDateString
				End If

				a_FG(idx + 1, 2) = datestr & " " & date_.ToLongTimeString
			Else
				a_FG(idx + 1, 2) = ""
			End If

		Next

	End Sub

	'=============================================================================
	Private Sub UpdateGUI()
		'=============================================================================

		UpdateFlexGrid(Me.FG_Std, Me.FunctionArguments)

	End Sub

	'=============================================================================
	Private Sub SetButtonState(ByVal a_ena As Boolean)
		'=============================================================================
		Dim enA As Boolean = False
		' Passing False disables both buttons whatever the state; passing True re-checks the reset
		' argument's configuration.
		If a_ena Then
			enA = (Me.FunctionArguments(C_ErrorHist_ResetErrRecords).CommunicationItem <> "")
		End If

		' Update needs the panel to be idle. Reset also needs the service access value to equal 1.
		btnUpdate.Enabled = (enA And m_State = eStates.NoAction)
		btnResetErrRec.Enabled = (enA And m_State = eStates.NoAction And Me.FunctionArguments(C_ServiceAccess).IntValue = 1)
	End Sub

#Region "Connection handling"
	'=============================================================================

	'==============================================================================
	Private Function OpenConnection(ByVal a_type As TValidateType) As Boolean
		'==============================================================================

		If m_IsConnectionOpened Then
			' An open connection means a transaction is under way, so callers treat False as "do
			' not start another".
			OpenConnection = False
			Exit Function
		End If

		' With no communication interface the flag stays False and the open is reported as failed.
		If Not IsNothing(Me.ICommunication) Then
			m_IsConnectionOpened = Me.ICommunication.openConnection(a_type)
		End If

		OpenConnection = m_IsConnectionOpened
	End Function

	'==============================================================================
	Private Sub CloseConnection()
		'==============================================================================

		If m_IsConnectionOpened Then
			If Not IsNothing(Me.ICommunication) Then
				Me.ICommunication.closeConnection()
			End If

			m_IsConnectionOpened = False
		End If

	End Sub

#End Region

#Region "Read / save functions with the device"
	'=============================================================================

	'=============================================================================
	Private Sub ReadErrorHistory()
		'=============================================================================

		Dim args(m_ErrorHist_Count * 2 - 1) As IFunctionArgument
		For idx As Integer = 0 To m_ErrorHist_Count - 1
			args(idx) = Me.FunctionArguments(C_ErrorHist_Counters + idx)
		Next

		For idx As Integer = 0 To m_ErrorHist_Count - 1
			args(m_ErrorHist_Count + idx) = Me.FunctionArguments(m_ErrorHist_Timestamps_Start + idx)
		Next

		' Set before ReadFromDevice so the completion handler sees the right action.
		m_CommAction = eCommTransAction.ReadErrorHistory
		ReadFromDevice(args)
	End Sub

	'==============================================================================
	Private Sub ResetErrorHistory()
		'==============================================================================

		Dim args(0) As IFunctionArgument
		args(0) = Me.FunctionArguments(C_ErrorHist_ResetErrRecords)

		m_CommAction = eCommTransAction.ResetErrorRecords
		' Only the reset argument is written; the fresh values come from the read chained in
		' OperationWithDevice_Success.
		WriteToDevice(args)
	End Sub


	'=============================================================================
#End Region

#End Region

	'=============================================================================
#Region "Events managers"
	'=============================================================================

	'=============================================================================
	Private Sub FlexGrid_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles FG_Std.Resize
		'=============================================================================
		Dim fg As C1FlexGrid = CType(sender, C1FlexGrid)
		With fg
			' When the grid is no wider than the two fixed columns, column 0 keeps its width.
			If .Width > m_InitWidth2and3Cols Then
				.Cols(0).Width = .Width - m_InitWidth2and3Cols
			End If
		End With

	End Sub

	'=============================================================================
	Private Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
		'=============================================================================

		If Not OpenConnection(TValidateType.SingleDevice) Then
			Exit Sub
		End If

		m_State = eStates.ReadData_InProgress
		SetButtonState(False)
		ReadErrorHistory()

	End Sub
	'=============================================================================
	Private Sub btnResetErrRec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetErrRec.Click
		'=============================================================================

		If Not OpenConnection(TValidateType.SingleDevice) Then
			Exit Sub
		End If

		' Service access is checked after opening, so the connection is closed again before the
		' warning is shown.
		If Me.FunctionArguments(C_ServiceAccess).IntValue <> 1 Then
			CloseConnection()
			Call CUtils.FrameMessage(Me.AppEnvironment, _
									 "$msg_EnterServicePassword", "$cpt_OW5200_PA_DTM", _
									 MessageBoxButtons.OK, MessageBoxIcon.Warning, _
									 MessageBoxDefaultButton.Button1)
			Exit Sub
		End If

		m_State = eStates.WriteData_InProgress
		SetButtonState(False)
		ResetErrorHistory()

	End Sub

#End Region

	'=============================================================================
#Region "Handlers managing the device communication"
	'=============================================================================

	'=============================================================================
	Private Sub OperationWithDevice_Success() Handles MyBase.CommTransactionsFinished
		'=============================================================================

		Select Case m_CommAction
			' Read finished: close the connection, return to idle, re-enable the buttons and
			' redraw the grid from the updated arguments.
			Case eCommTransAction.ReadErrorHistory
				CloseConnection()
				m_CommAction = eCommTransAction.NoAction
				m_State = eStates.NoAction
				SetButtonState(True)
				UpdateGUI()

			' Reset finished: the connection stays open and a read follows, so the grid shows the
			' cleared values.
			Case eCommTransAction.ResetErrorRecords
				m_State = eStates.ReadData_InProgress
				ReadErrorHistory()

			' A completion with no pending action changes nothing.
			Case eCommTransAction.NoAction
				Exit Sub
		End Select
	End Sub

	'=============================================================================
	Private Sub OperationWithDevice_Error(ByVal a_args As ICommunicationItemEventArgs) Handles MyBase.CommTransactionsFinishedWithError
		'=============================================================================

		If m_State = eStates.NoAction Then
			Exit Sub
		End If

		' Any failed transaction, read or reset, drops the connection and returns the panel to
		' idle without updating the grid.
		CloseConnection()
		m_State = eStates.NoAction
		m_CommAction = eCommTransAction.NoAction
		SetButtonState(True)

		Return

	End Sub
	'==============================================================================
	Private Sub DataToExternalControlUpdated() Handles MyBase.UpdateDataToExternalControlFinished
		'==============================================================================

		SetButtonState(True)
	End Sub

#End Region

	'=============================================================================
#Region "Properties"
	'=============================================================================
#End Region

End Class
