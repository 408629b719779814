Imports IKS.DTM.PrivateFunctions
Imports JALDETO.GUI

Namespace GUI
''' <summary>
''' Base of the parameter panels: a header, the grid FG_Std with a row per argument (name, value),
''' Update, which reads the arguments from the device, and on the editing panels Write, which puts
''' the edited grid values into the arguments and sends them to the device. The arguments are read
''' on open when one of them has a communication item; the buttons are off while a transaction
''' runs. A panel that inherits it may show other rows (ShowValues), read and write otherwise
''' (ReadValues, WriteValues) and name a file in txtFile; such a file panel reads only when asked.
''' Function argument layout: that of the panel that inherits it.
''' </summary>
Public Class CParameterPanel
	Inherits CJaldetoAuxPrivateGUIComm

	'=============================================================================
#Region "Private variables"
	'=============================================================================
	''' <summary>Dictionary key prefix of the panel's texts; the header is KeyPrefix_Header.</summary>
	Private m_KeyPrefix As String
	Private m_InProgress As Boolean
	Private m_IsConnectionOpened As Boolean
#End Region

	'=============================================================================
#Region "Constructors / destructors"
	'=============================================================================
	Public Sub New()
		'*** This call is required by the Windows Form Designer. ***
		InitializeComponent()
	End Sub

	'=============================================================================
	Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment, ByVal a_KeyPrefix As String, _
				   ByVal a_Editable As Boolean, Optional ByVal a_FileName As String = Nothing)
		'=============================================================================
		MyBase.New(a_args, a_env)
		InitializeComponent()

		m_KeyPrefix = a_KeyPrefix
		btnWrite.Visible = a_Editable
		lblFile.Visible = a_FileName IsNot Nothing
		txtFile.Visible = a_FileName IsNot Nothing
		txtFile.Text = a_FileName

		Me.Translator.AddDictionaryFile("PrFunc_pa45d001")
		lblHeader.BackColor = CStyleGuideColors.COLOR_NAVIGATION
		lblFooter.BackColor = CStyleGuideColors.COLOR_NAVIGATION
		lblStatus.BackColor = CStyleGuideColors.COLOR_NAVIGATION
		btnUpdate.BackColor = CStyleGuideColors.COLOR_NAVIGATION
		btnWrite.BackColor = CStyleGuideColors.COLOR_NAVIGATION
		SetLanguage(a_env.Language)

		ShowValues()
		If a_FileName Is Nothing AndAlso IsBound() Then
			btnUpdate_Click(btnUpdate, System.EventArgs.Empty)
		Else
			SetButtonState()
		End If
	End Sub
#End Region

	'=============================================================================
#Region "Overridables"
	'=============================================================================
	Public Overrides Function Close() As Boolean
		CloseConnection()
		Call Dispose(True)
		Return MyBase.Close
	End Function

	Public Overrides Sub SetLanguage(ByVal a_lng As String)
		MyBase.SetLanguage(a_lng)
		With Me.Translator
			lblHeader.Text = "  " & .GetEntry(m_KeyPrefix & "_Header")
			btnUpdate.Text = .GetEntry("btn_Update")
			btnWrite.Text = .GetEntry("btn_Write")
			lblFile.Text = .GetEntry("Panel_File")
			FG_Std(0, 0) = .GetEntry("Panel_colName")
			FG_Std(0, 1) = .GetEntry("Panel_colValue")
		End With
	End Sub

	''' <summary>Fills the grid: a row per argument, its name and value.</summary>
	Protected Overridable Sub ShowValues()
		SetRows(Me.FunctionArguments.Length)
		For idx As Integer = 0 To Me.FunctionArguments.Length - 1
			FG_Std(idx + 1, 0) = Me.FunctionArguments(idx).Name
			FG_Std(idx + 1, 1) = Me.FunctionArguments(idx).Value
		Next
	End Sub

	''' <summary>Starts the read of Update; its end calls EndTransaction.</summary>
	Protected Overridable Sub ReadValues()
		ReadFromDevice(Me.FunctionArguments)
	End Sub

	''' <summary>Starts the write of Write; its end calls EndTransaction.</summary>
	Protected Overridable Sub WriteValues()
		WriteRows(0, Me.FunctionArguments.Length - 1)
	End Sub
#End Region

	'=============================================================================
#Region "Transactions"
	'=============================================================================
	Protected Sub SetRows(ByVal a_Count As Integer)
		FG_Std.Rows.Count = a_Count + 1
	End Sub

	''' <summary>Puts the edited grid values of arguments a_First to a_Last into them and writes only those.</summary>
	Protected Sub WriteRows(ByVal a_First As Integer, ByVal a_Last As Integer)
		Dim l_Args As New List(Of IFunctionArgument)
		For idx As Integer = a_First To a_Last
			Me.FunctionArguments(idx).Value = CStr(FG_Std(idx + 1, 1))
			l_Args.Add(Me.FunctionArguments(idx))
		Next
		WriteToDevice(l_Args.ToArray())
	End Sub

	''' <summary>Ends the transaction that runs: the connection closes, the footer shows a_Text,
	''' the grid is filled anew and, last, the buttons turn on.</summary>
	Protected Sub EndTransaction(ByVal a_Text As String)
		CloseConnection()
		m_InProgress = False
		lblStatus.Text = a_Text
		ShowValues()
		SetButtonState()
	End Sub

	Private Function IsBound() As Boolean
		For Each l_Arg As IFunctionArgument In Me.FunctionArguments
			If l_Arg.CommunicationItem <> "" Then Return True
		Next
		Return False
	End Function

	Private Sub SetButtonState()
		Dim l_Enabled As Boolean = IsBound() And Not m_InProgress
		btnUpdate.Enabled = l_Enabled
		btnWrite.Enabled = l_Enabled
	End Sub

	Private Sub CloseConnection()
		If m_IsConnectionOpened AndAlso Not IsNothing(Me.ICommunication) Then Me.ICommunication.closeConnection()
		m_IsConnectionOpened = False
	End Sub

	''' <summary>Opens the connection and runs a_Action as a transaction; a failure ends it at once.</summary>
	Private Sub RunTransaction(ByVal a_Action As Action)
		' A click during a transaction is refused rather than starting another.
		If m_InProgress OrElse IsNothing(Me.ICommunication) Then Exit Sub
		m_IsConnectionOpened = Me.ICommunication.openConnection(TValidateType.SingleDevice)
		If Not m_IsConnectionOpened Then Exit Sub

		m_InProgress = True
		lblStatus.Text = ""
		SetButtonState()
		Try
			a_Action()
		Catch ex As Exception
			EndTransaction(ex.Message)
		End Try
	End Sub
#End Region

	'=============================================================================
#Region "Events managers"
	'=============================================================================
	Private Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
		RunTransaction(AddressOf ReadValues)
	End Sub

	Private Sub btnWrite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnWrite.Click
		RunTransaction(AddressOf WriteValues)
	End Sub

	Private Sub OperationWithDevice_Success() Handles MyBase.CommTransactionsFinished
		If m_InProgress Then EndTransaction(Me.Translator.GetEntry("Panel_Done"))
	End Sub

	Private Sub OperationWithDevice_Error(ByVal a_args As ICommunicationItemEventArgs) Handles MyBase.CommTransactionsFinishedWithError
		If m_InProgress Then EndTransaction(String.Format(Me.Translator.GetEntry("Panel_CommError"), a_args.Item))
	End Sub
#End Region

End Class
End Namespace
