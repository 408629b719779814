Imports System.Threading

''' <summary>The frame's part in the tests: arguments, environment, simulated device, clicks, waiting.</summary>
Public Module MTestHost

    ''' <summary>An environment on a new simulated device; its messages are answered with a_Answer.</summary>
    Public Function NewEnv(Optional ByVal a_Answer As DialogResult = DialogResult.OK) As CAppEnvironment
        Dim l_Env As New CAppEnvironment(New CSimulatedDevice)
        l_Env.Answer = a_Answer
        Return l_Env
    End Function

    Public Function Device(ByVal a_env As IAppEnvironment) As CSimulatedDevice
        Return CType(a_env.Communication, CSimulatedDevice)
    End Function

    ''' <summary>Arguments A0, A1, ... with these values, not bound to the device.</summary>
    Public Function Args(ByVal ParamArray a_Values() As String) As IFunctionArgument()
        Dim l_Args(a_Values.Length - 1) As IFunctionArgument
        For l_Index As Integer = 0 To a_Values.Length - 1
            l_Args(l_Index) = New CFunctionArgument("A" & l_Index, "A" & l_Index, "", a_Values(l_Index), "", "", TDataSource.Device)
        Next
        Return l_Args
    End Function

    ''' <summary>Arguments bound to items I0, I1, ... of the device, which holds these values.</summary>
    Public Function Bound(ByVal a_env As IAppEnvironment, ByVal ParamArray a_Values() As String) As IFunctionArgument()
        Dim l_Args() As IFunctionArgument = Args(a_Values)
        For l_Index As Integer = 0 To l_Args.Length - 1
            CType(l_Args(l_Index), CFunctionArgument).CommunicationItem = "I" & l_Index
            Device(a_env).SetItem("I" & l_Index, a_Values(l_Index), False)
        Next
        Return l_Args
    End Function

    Public Function Find(ByVal a_Panel As Control, ByVal a_Name As String) As Control
        Return a_Panel.Controls.Find(a_Name, True)(0)
    End Function

    Public Sub Click(ByVal a_Panel As Control, ByVal a_Name As String)
        Dim l_Button As Button = CType(Find(a_Panel, a_Name), Button)
        Assert.True(l_Button.Enabled, a_Name & " is off")
        l_Button.PerformClick()
    End Sub

    ''' <summary>Pumps messages until a_Condition holds; fails after 10 s.</summary>
    Public Sub WaitFor(ByVal a_Condition As Func(Of Boolean))
        Dim l_Watch As Stopwatch = Stopwatch.StartNew()
        While Not a_Condition()
            Assert.True(l_Watch.ElapsedMilliseconds < 10000, "timed out")
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub

    Public Function Grid(ByVal a_Panel As Control) As C1.Win.C1FlexGrid.C1FlexGrid
        Return CType(Find(a_Panel, "FG_Std"), C1.Win.C1FlexGrid.C1FlexGrid)
    End Function

End Module
