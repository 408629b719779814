Imports IKS.DTM.PrivateFunctions

''' <summary>
''' Moves the empty spectrum between the device and the file named on the panel, through an
''' embedded CFFBlockTransfer whose progress bar shows the transfer. Update reads it from the
''' device, checks it with GetES, shows its header and saves its hex text to the file; Write reads
''' the file, checks it and writes it to the device. A spectrum that GetES refuses is neither saved
''' nor written, and the footer gives GetES's reason. Function argument layout (that of
''' CFFBlockTransfer at 0): 0 update command, 1 and 2 not used, 3 to 12 the data blocks of 222
''' characters, 13 not used, 14 update timeout (ms), 15 repeat timeout (ms).
''' </summary>
Public Class CUpDownEmptySpectrum
    Inherits GUI.CParameterPanel

    Private Const C_EmptySpectrum As Integer = 0

    Private WithEvents m_Transfer As CFFBlockTransfer
    Private m_Header As CFFBlockTransfer.T_EmptySpectrumHeader
    Private m_HasHeader As Boolean
    Private m_Writing As Boolean

    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env, "ES", True, "EmptySpectrum.txt")
        m_Transfer = New CFFBlockTransfer
        m_Transfer.Name = "m_Transfer"
        m_Transfer.Location = New Point(36, 298)
        m_Transfer.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        m_Transfer.TransferText = ""
        Me.Controls.Add(m_Transfer)
        m_Transfer.Init(a_args, a_env)
    End Sub

    Public Overrides Function Close() As Boolean
        m_Transfer.Close()
        Return MyBase.Close()
    End Function

    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        MyBase.SetLanguage(a_lng)
        btnUpdate.Text = Me.Translator.GetEntry("ES_btnUpdate")
        btnWrite.Text = Me.Translator.GetEntry("ES_btnWrite")
    End Sub

    ''' <summary>The header of the last spectrum checked, a row a field.</summary>
    Protected Overrides Sub ShowValues()
        Dim l_Fields() As System.Reflection.FieldInfo = GetType(CFFBlockTransfer.T_EmptySpectrumHeader).GetFields()
        SetRows(If(m_HasHeader, l_Fields.Length, 0))
        If Not m_HasHeader Then Exit Sub
        For idx As Integer = 0 To l_Fields.Length - 1
            FG_Std(idx + 1, 0) = l_Fields(idx).Name
            FG_Std(idx + 1, 1) = l_Fields(idx).GetValue(m_Header)
        Next
    End Sub

    Protected Overrides Sub ReadValues()
        m_Writing = False
        m_Transfer.TransferText = Me.Translator.GetEntry("ES_Reading")
        If Not m_Transfer.ReadEmptySpectrum(C_EmptySpectrum) Then EndTransaction(Me.Translator.GetEntry("Transfer_NotStarted"))
    End Sub

    Protected Overrides Sub WriteValues()
        Dim l_Data As String = System.IO.File.ReadAllText(txtFile.Text).Trim()
        If Not Check(l_Data) Then Exit Sub
        m_Writing = True
        m_Transfer.TransferText = Me.Translator.GetEntry("ES_Writing")
        If Not m_Transfer.WriteEmptySpectrum(C_EmptySpectrum, l_Data) Then EndTransaction(Me.Translator.GetEntry("Transfer_NotStarted"))
    End Sub

    ''' <summary>True when GetES takes a_Data; else the transaction ends with GetES's reason.</summary>
    Private Function Check(ByVal a_Data As String) As Boolean
        Dim l_ES As CFFBlockTransfer.T_EmptySpectrum
        Dim l_Result As CFFBlockTransfer.eESDataTest = m_Transfer.GetES(l_ES, a_Data)
        If l_Result <> CFFBlockTransfer.eESDataTest.ES_Correct Then
            EndTransaction(String.Format(Me.Translator.GetEntry("ES_Refused"), Me.Translator.GetEntry(l_Result.ToString)))
            Return False
        End If
        m_Header = l_ES.Header
        m_HasHeader = True
        Return True
    End Function

    Private Sub m_Transfer_JobFinished(ByVal a_Reason As CFFBlockTransfer.eJobFinishedReason) Handles m_Transfer.JobFinished
        Try
            If a_Reason <> CFFBlockTransfer.eJobFinishedReason.Success Then
                EndTransaction(String.Format(Me.Translator.GetEntry("Transfer_Failed"), a_Reason))
            ElseIf m_Writing Then
                EndTransaction(Me.Translator.GetEntry("ES_Written"))
            ElseIf Check(m_Transfer.ExtractedData) Then
                System.IO.File.WriteAllText(txtFile.Text, m_Transfer.ExtractedData)
                EndTransaction(String.Format(Me.Translator.GetEntry("ES_Saved"), txtFile.Text))
            End If
        Catch ex As Exception
            EndTransaction(ex.Message)
        End Try
    End Sub

End Class
