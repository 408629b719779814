' Stand-in for the vendor's conversion library (JALDETO.Conversion): unit conversion between
' PROFIBUS PA unit codes, and the translated-string helper.
Imports IKS.DTM.PrivateFunctions

Namespace JALDETO.Conversion

    ''' <summary>
    ''' Converts values between PROFIBUS PA unit codes of one kind (temperature, length, volume,
    ''' pressure, volume flow, percent). A value in a unit is value * factor + offset in the
    ''' kind's base unit.
    ''' </summary>
    Public Class CUnitConversion

        Private Structure SUnit
            Dim Kind As String
            Dim Factor As Double
            Dim Offset As Double
            Sub New(ByVal a_Kind As String, ByVal a_Factor As Double, Optional ByVal a_Offset As Double = 0)
                Kind = a_Kind
                Factor = a_Factor
                Offset = a_Offset
            End Sub
        End Structure

        Private Shared ReadOnly m_Units As New Dictionary(Of Integer, SUnit) From { _
            {1000, New SUnit("T", 1)}, {1001, New SUnit("T", 1, 273.15)}, _
            {1002, New SUnit("T", 5 / 9, 459.67 * 5 / 9)}, {1003, New SUnit("T", 5 / 9)}, _
            {1010, New SUnit("L", 1)}, {1011, New SUnit("L", 1000)}, {1012, New SUnit("L", 0.01)}, _
            {1013, New SUnit("L", 0.001)}, {1018, New SUnit("L", 0.3048)}, {1019, New SUnit("L", 0.0254)}, _
            {1020, New SUnit("L", 0.9144)}, _
            {1034, New SUnit("V", 1)}, {1038, New SUnit("V", 0.001)}, {1041, New SUnit("V", 0.1)}, _
            {1043, New SUnit("V", 0.028316846592)}, {1048, New SUnit("V", 0.003785411784)}, _
            {1049, New SUnit("V", 0.00454609)}, _
            {1130, New SUnit("P", 1)}, {1132, New SUnit("P", 1000000.0)}, {1133, New SUnit("P", 1000)}, _
            {1137, New SUnit("P", 100000.0)}, {1138, New SUnit("P", 100)}, {1141, New SUnit("P", 6894.757293168)}, _
            {1342, New SUnit("%", 1)}, _
            {1347, New SUnit("F", 1)}, {1348, New SUnit("F", 1 / 60)}, {1349, New SUnit("F", 1 / 3600)}, _
            {1351, New SUnit("F", 0.001)}, {1352, New SUnit("F", 0.001 / 60)}, {1353, New SUnit("F", 0.001 / 3600)}}

        ''' <summary>
        ''' args(1) is the target unit and args(2) the source unit; every later argument is converted
        ''' from the one to the other, except unit-typed ones, which take the target unit. Values stay
        ''' as they are where the units are not of one known kind. Then args(2) takes args(1).
        ''' </summary>
        Public Shared Sub DoUnitConversion(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
            Dim l_To, l_From As SUnit
            Dim l_Convert As Boolean = m_Units.TryGetValue(a_args(1).IntValue, l_To) AndAlso _
                m_Units.TryGetValue(a_args(2).IntValue, l_From) AndAlso l_To.Kind = l_From.Kind

            For l_Index As Integer = 3 To a_args.Length - 1
                If a_args(l_Index).ArgumentType = "unit" Then
                    a_args(l_Index).IntValue = a_args(1).IntValue
                ElseIf l_Convert Then
                    Dim l_Base As Double = a_args(l_Index).DoubleValue * l_From.Factor + l_From.Offset
                    a_args(l_Index).DoubleValue = (l_Base - l_To.Offset) / l_To.Factor
                End If
            Next

            a_args(2).Value = a_args(1).Value
        End Sub

    End Class

End Namespace

Namespace JALDETO.Conversion.General

    Public Class CExtraction

        ''' <summary>The text of a_Key in the dictionary a_Dictionary, in the environment's language.</summary>
        Public Shared Function GetTranslatedString(ByVal a_env As IAppEnvironment, ByVal a_Dictionary As String, ByVal a_Key As String) As String
            Dim l_Translator As New JALDETO.GUI.CJaldetoPrivateGUITranslator(a_env)
            l_Translator.AddDictionaryFile(a_Dictionary)
            l_Translator.RunTranslation(a_env.Language)
            Return l_Translator.GetEntry(a_Key)
        End Function

    End Class

End Namespace
