Imports IKS.DTM.PrivateFunctions

Namespace GUI.Diagnosis
''' <summary>
''' Diagnosis: Update reads the analysis-data block through CFBT_2 and shows its bytes, sixteen a
''' row, and the time its transfer began; any other end of the transfer is shown in the footer.
''' Function argument layout (that of CFBT_2.ReadAnalysisData at 0): 0 update command, 1 to 11 the
''' data blocks, 12 update timeout (ms), 13 repeat timeout (ms), 14 size of the analysis data in
''' bytes.
''' </summary>
Public Class CDiagnosis_2
    Inherits CParameterPanel

    Private Const C_AnalysisData As Integer = 0
    Private Const C_AnalysisDataSize As Integer = 14

    ' Made on the first read, which may run while the base constructor opens the panel.
    Private WithEvents m_FBT As CFBT_2
    Private m_Data() As Byte

    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env, "Diagnosis", False)
    End Sub

    Public Overrides Function Close() As Boolean
        If m_FBT IsNot Nothing Then m_FBT.Close()
        Return MyBase.Close()
    End Function

    Protected Overrides Sub ShowValues()
        Dim l_Rows As Integer = If(m_Data Is Nothing, 0, (m_Data.Length + 15) \ 16)
        SetRows(l_Rows)
        For idx As Integer = 0 To l_Rows - 1
            FG_Std(idx + 1, 0) = (idx * 16).ToString("X4")
            FG_Std(idx + 1, 1) = BitConverter.ToString(m_Data, idx * 16, Math.Min(16, m_Data.Length - idx * 16)).Replace("-", " ")
        Next
    End Sub

    Protected Overrides Sub ReadValues()
        If m_FBT Is Nothing Then
            m_FBT = New CFBT_2
            m_FBT.Init(Me.FunctionArguments, Me.AppEnvironment)
        End If
        If Not m_FBT.ReadAnalysisData(C_AnalysisData) Then EndTransaction(Me.Translator.GetEntry("Transfer_NotStarted"))
    End Sub

    Private Sub m_FBT_JobFinished(ByVal a_Reason As CFBT_2.eJobFinishedReason) Handles m_FBT.JobFinished
        If a_Reason <> CFBT_2.eJobFinishedReason.Success Then
            EndTransaction(String.Format(Me.Translator.GetEntry("Transfer_Failed"), a_Reason))
        ElseIf m_FBT.GetAD(m_Data, m_FBT.ExtractedData, Me.FunctionArguments(C_AnalysisDataSize).IntValue) Then
            EndTransaction(String.Format(Me.Translator.GetEntry("Diagnosis_ReadAt"), m_FBT.ActionStartTime))
        Else
            m_Data = Nothing
            EndTransaction(Me.Translator.GetEntry("Diagnosis_WrongSize"))
        End If
    End Sub

End Class
End Namespace
