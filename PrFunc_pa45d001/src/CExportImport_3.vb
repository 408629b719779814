Imports IKS.DTM.PrivateFunctions

''' <summary>
''' Exports the device's values to the file named on the panel, ID and value a line with a tab
''' between, and imports such a file back. Update reads every argument from the device through
''' CFBT_2.UploadConfigData and saves them; Write reads the file into the arguments by ID and
''' writes only those to the device. Function argument layout: 0 to n-1 the configuration values, each
''' with its communication item.
''' </summary>
Public Class CExportImport_3
    Inherits GUI.CParameterPanel

    Private WithEvents m_FBT As CFBT_2

    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env, "ExportImport", True, "Export.txt")
        m_FBT = New CFBT_2
        m_FBT.Init(a_args, a_env)
    End Sub

    Public Overrides Function Close() As Boolean
        m_FBT.Close()
        Return MyBase.Close()
    End Function

    Public Overrides Sub SetLanguage(ByVal a_lng As String)
        MyBase.SetLanguage(a_lng)
        btnUpdate.Text = Me.Translator.GetEntry("ExportImport_btnUpdate")
        btnWrite.Text = Me.Translator.GetEntry("ExportImport_btnWrite")
    End Sub

    Protected Overrides Sub ReadValues()
        m_FBT.UploadConfigData(0, Me.FunctionArguments.Length - 1)
    End Sub

    Protected Overrides Sub WriteValues()
        Dim l_Named As New List(Of IFunctionArgument)
        For Each l_Line As String In System.IO.File.ReadAllLines(txtFile.Text)
            Dim l_Parts() As String = l_Line.Split(ControlChars.Tab)
            For Each l_Arg As IFunctionArgument In Me.FunctionArguments
                If l_Parts.Length = 2 AndAlso l_Arg.ID = l_Parts(0) Then
                    l_Arg.Value = l_Parts(1)
                    If Not l_Named.Contains(l_Arg) Then l_Named.Add(l_Arg)
                End If
            Next
        Next
        WriteToDevice(l_Named.ToArray())
    End Sub

    Private Sub m_FBT_JobFinished(ByVal a_Reason As CFBT_2.eJobFinishedReason) Handles m_FBT.JobFinished
        If a_Reason <> CFBT_2.eJobFinishedReason.Success Then
            EndTransaction(String.Format(Me.Translator.GetEntry("Transfer_Failed"), a_Reason))
            Exit Sub
        End If
        Try
            Dim l_Lines As New List(Of String)
            For Each l_Arg As IFunctionArgument In Me.FunctionArguments
                l_Lines.Add(l_Arg.ID & ControlChars.Tab & l_Arg.Value)
            Next
            System.IO.File.WriteAllLines(txtFile.Text, l_Lines)
            EndTransaction(String.Format(Me.Translator.GetEntry("ExportImport_Exported"), txtFile.Text))
        Catch ex As Exception
            EndTransaction(ex.Message)
        End Try
    End Sub

End Class
