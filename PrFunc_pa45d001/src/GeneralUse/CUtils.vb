Imports System.Globalization
Imports System.Reflection
Imports IXRIRIO.TurboDataSet
Imports JALDETO.Conversion.General
Imports IKS.DTM.PrivateFunctions

Namespace GeneralUse
''' <summary>
''' Helpers shared by the private functions and panels: frame messages, the data model tables, and
''' hex and number conversions.
''' </summary>
Public Class CUtils

    Private Const C_Dictionary As String = "PrFunc_pa45d001"

    ''' <summary>Shows the exception through the frame, naming the method it occurred in.</summary>
    Public Shared Sub ShowException(ByVal a_Method As MethodBase, ByVal a_ex As Exception, ByVal a_env As IAppEnvironment)
        Dim l_Function As String = a_Method.ReflectedType.ToString & "." & a_Method.Name
        a_env.ShowMessage("Exception occured in " & vbCrLf & _
                          "Assembly: " & Assembly.GetExecutingAssembly.ToString & vbCrLf & _
                          "Function: " & l_Function & vbCrLf & _
                          "Exception Source: " & a_ex.Source & vbCrLf & _
                          "Exception Message: " & a_ex.Message, _
                          "Exception occured in " & l_Function, _
                          MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End Sub

    ''' <summary>
    ''' Shows a message through the frame and returns the answer. A text or caption of the form
    ''' "$key" is the entry key of the dictionary PrFunc_pa45d001 in the frame's language; any other
    ''' is shown as it is.
    ''' </summary>
    Public Shared Function FrameMessage(ByVal a_env As IAppEnvironment, ByVal a_Text As String, ByVal a_Caption As String, _
                                        ByVal a_Buttons As MessageBoxButtons, ByVal a_Icon As MessageBoxIcon, _
                                        ByVal a_DefaultButton As MessageBoxDefaultButton) As DialogResult
        Return a_env.ShowMessage(Translate(a_env, a_Text), Translate(a_env, a_Caption), a_Buttons, a_Icon, a_DefaultButton)
    End Function

    Private Shared Function Translate(ByVal a_env As IAppEnvironment, ByVal a_Text As String) As String
        If Not a_Text.StartsWith("$") Then Return a_Text
        Return CExtraction.GetTranslatedString(a_env, C_Dictionary, a_Text.Substring(1))
    End Function

    ''' <summary>
    ''' The table a_TableName of the XML data set a_FileName, which lies beside this assembly. Where
    ''' it can't be read, the error is shown and the table comes back empty.
    ''' </summary>
    Public Shared Function GetTable(ByVal a_FileName As String, ByVal a_TableName As String, ByVal a_env As IAppEnvironment) As CTurboDataTable
        Dim l_Table As New CTurboDataTable
        Try
            Dim l_DataSet As New DataSet
            l_DataSet.ReadXml(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(New Uri(GetType(CUtils).Assembly.CodeBase).LocalPath), a_FileName))
            l_Table.Merge(l_DataSet.Tables(a_TableName))
        Catch ex As Exception
            ShowException(MethodBase.GetCurrentMethod, ex, a_env)
        End Try
        Return l_Table
    End Function

    ''' <summary>The a_Column value of the first row whose a_KeyColumn is a_Key; "" where there is none.</summary>
    Public Shared Function GetItem(ByVal a_Table As CTurboDataTable, ByVal a_Column As String, ByVal a_KeyColumn As String, ByVal a_Key As String) As String
        For Each l_Row As DataRow In a_Table.Rows
            If l_Row(a_KeyColumn).ToString = a_Key Then Return l_Row(a_Column).ToString
        Next
        Return ""
    End Function

    ''' <summary>True when a_Text is not empty and holds hex digits only.</summary>
    Public Shared Function IsValidHexString(ByVal a_Text As String) As Boolean
        If a_Text = "" Then Return False
        For Each l_Char As Char In a_Text
            If Not Uri.IsHexDigit(l_Char) Then Return False
        Next
        Return True
    End Function

    ''' <summary>a_Value in upper-case hex, filled with leading zeros to a_Digits when a_FillZeros.</summary>
    Public Shared Function GetHexFromLong(ByVal a_Value As Long, ByVal a_Digits As Integer, ByVal a_FillZeros As Boolean) As String
        Dim l_Hex As String = Hex(a_Value)
        If a_FillZeros Then l_Hex = l_Hex.PadLeft(a_Digits, "0"c)
        Return l_Hex
    End Function

    ''' <summary>The byte whose two hex digits start at character a_Offset.</summary>
    Public Shared Function HexToByte(ByVal a_Text As String, ByVal a_Offset As Integer) As Byte
        Return Convert.ToByte(a_Text.Substring(a_Offset, 2), 16)
    End Function

    ''' <summary>
    ''' a_Value at the precision of a Single, as the device stores it, so that 0.1 stays 0.1 and does
    ''' not become 0.100000001490116.
    ''' </summary>
    Public Shared Function AdjustDoubleToSingle(ByVal a_Value As Double) As Double
        Return Double.Parse(CSng(a_Value).ToString("R", CultureInfo.InvariantCulture), CultureInfo.InvariantCulture)
    End Function

End Class
End Namespace
