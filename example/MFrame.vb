''' <summary>
''' The frame's part, and no more: registers the DTM's COM types, creates the DTM by its ProgId, and
''' calls the private functions of the functions file with their arguments and the frame's
''' environment, on a simulated device that starts from the file's values.
''' Usage: Frame.exe [functions file] [function [--answer Yes|No|OK]]. With a function named, it runs
''' that function without a window, prints its result and the arguments' values, and answers its
''' messages with the given answer (OK where none is given).
''' </summary>
Module MFrame

    ''' <summary>A function of the file: its CurrentAction and its arguments.</summary>
    Private Class CFunction
        Public Action As TCurrentAction = TCurrentAction.None
        Public ReadOnly Arguments As New List(Of IFunctionArgument)
    End Class

    Private ReadOnly m_Functions As New Dictionary(Of String, CFunction)
    Private m_Env As CAppEnvironment
    Private m_Panel As IExternGUIControl

    Public Function Main(ByVal a_Args() As String) As Integer
        Dim l_File As String = If(a_Args.Length > 0, a_Args(0), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "functions.txt"))
        If a_Args.Length < 2 Then
            Application.EnableVisualStyles()
            ' The device answers through the window's message loop, as a frame's communication does.
            Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        End If
        m_Env = New CAppEnvironment(New CSimulatedDevice)
        Load(l_File)

        If a_Args.Length >= 2 Then
            Dim l_Answer As Integer = Array.IndexOf(a_Args, "--answer")
            m_Env.Answer = If(l_Answer > 0, CType([Enum].Parse(GetType(DialogResult), a_Args(l_Answer + 1), True), DialogResult), DialogResult.OK)
            Console.WriteLine(Run(a_Args(1)))
            Return 0
        End If

        ' COM registration: every register function of the DTM's assembly, with its type.
        For Each l_Type As Type In GetType(pa45d001_1_00.CDtmMain).Assembly.GetTypes()
            For Each l_Method As Reflection.MethodInfo In l_Type.GetMethods()
                If l_Method.IsDefined(GetType(Runtime.InteropServices.ComRegisterFunctionAttribute), False) Then l_Method.Invoke(Nothing, New Object() {l_Type})
            Next
        Next
        For Each l_Entry In IKS.DTM.FDT.Runtime.CRTRegisterServices.GetCatalogue()
            Console.WriteLine("Registered: {0} ({1})", l_Entry.Key, l_Entry.Value)
        Next

        Dim l_Dtm As Object = CreateObject("pa45d001_1_00.CDtmMain")
        l_Dtm.RTContext = m_Env
        Application.Run(New CFrameWindow(l_Dtm, m_Functions.Keys))
        Return 0
    End Function

    ''' <summary>Reads the functions file (its format is at its top) and fills the device from it.</summary>
    Private Sub Load(ByVal a_File As String)
        Dim l_Function As CFunction = Nothing
        For Each l_Line As String In IO.File.ReadAllLines(a_File)
            l_Line = l_Line.Trim()
            If l_Line = "" OrElse l_Line.StartsWith("#") Then Continue For
            If l_Line.StartsWith("[") Then
                l_Function = New CFunction
                m_Functions(l_Line.Trim("["c, "]"c)) = l_Function
            ElseIf l_Line.StartsWith("CurrentAction=") Then
                l_Function.Action = CType([Enum].Parse(GetType(TCurrentAction), l_Line.Substring("CurrentAction=".Length)), TCurrentAction)
            Else
                Dim l_Fields() As String = l_Line.Split("|"c)
                l_Function.Arguments.Add(New CFunctionArgument(l_Fields(0), l_Fields(1), l_Fields(2), l_Fields(3), l_Fields(4), l_Fields(5), _
                                                               CType([Enum].Parse(GetType(TDataSource), l_Fields(7)), TDataSource)))
                If l_Fields(2) <> "" Then CType(m_Env.Communication, CSimulatedDevice).SetItem(l_Fields(2), l_Fields(3), l_Fields(6) = "1")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Calls the function a_Name of PrFunc_pa45d001 by reflection. A panel is returned as it is;
    ''' any other result comes back as text with the arguments' values after the call.
    ''' </summary>
    Public Function Run(ByVal a_Name As String) As Object
        Dim l_Function As CFunction = m_Functions(a_Name)
        Dim l_Method As Reflection.MethodInfo = If(GetType(PrFunc_pa45d001.GeneralUse.CFunctionCalls).GetMethod(a_Name), _
                                                   GetType(PrFunc_pa45d001.CMethods).GetMethod(a_Name))
        m_Env.CurrentAction = l_Function.Action
        Dim l_Result As Object = l_Method.Invoke(Nothing, New Object() {l_Function.Arguments.ToArray(), m_Env})
        If TypeOf l_Result Is IExternGUIControl Then Return l_Result

        Dim l_Text As New Text.StringBuilder(a_Name & " = " & CStr(l_Result) & vbCrLf)
        For Each l_Arg As IFunctionArgument In l_Function.Arguments
            l_Text.AppendFormat("  {0} ({1}) = {2}{3}", l_Arg.ID, l_Arg.Name, l_Arg.Value, _
                                If((l_Arg.TreeItemFlags And TTreeItemFlags.titVisible) = 0, " [hidden]", "")).AppendLine()
        Next
        Return l_Text.ToString()
    End Function

    ''' <summary>Shows a_Panel inside the DTM's GUI control; the panel before is closed.</summary>
    Public Sub Show(ByVal a_Host As Control, ByVal a_Panel As IExternGUIControl)
        If m_Panel IsNot Nothing Then m_Panel.Close()
        a_Host.Controls.Clear()
        m_Panel = a_Panel
        CType(a_Panel, Control).Dock = DockStyle.Fill
        a_Host.Controls.Add(CType(a_Panel, Control))
    End Sub

End Module
