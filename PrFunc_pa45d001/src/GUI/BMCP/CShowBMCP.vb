Imports IKS.DTM.PrivateFunctions
Imports ICS.DTM.Comm_PB.BMCP

Namespace GUI.BMCP
''' <summary>
''' Shows the fields of the slave's bus master parameter set (BMCP) through CSlaveBMCP: slave flag,
''' maximum diagnosis length, ident number and user parameter data. Update reads it again. Function
''' argument layout: 0 the BMCP as hex text.
''' </summary>
Public Class CShowBMCP
    Inherits CParameterPanel

    Private Const C_BMCP As Integer = 0

    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env, "BMCP", False)
    End Sub

    Protected Overrides Sub ShowValues()
        Dim l_BMCP As New CSlaveBMCP(False)
        Try
            l_BMCP.SetBMCP(Me.FunctionArguments(C_BMCP).Value)
        Catch ex As Exception
            ' A BMCP too short for its fields shows no rows, and the footer says so.
            SetRows(0)
            lblStatus.Text = Me.Translator.GetEntry("BMCP_Invalid")
            Exit Sub
        End Try

        Dim l_Fields() As String = {l_BMCP.Std_Sl_Flag, l_BMCP.Std_Max_Diag_Data_Len, l_BMCP.Prm_Ident_Number, l_BMCP.Prm_User_Prm_Data}
        SetRows(l_Fields.Length)
        For idx As Integer = 0 To l_Fields.Length - 1
            FG_Std(idx + 1, 0) = Me.Translator.GetEntry("BMCP_Field" & idx)
            FG_Std(idx + 1, 1) = l_Fields(idx)
        Next
    End Sub

End Class
End Namespace
