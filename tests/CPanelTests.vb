Imports PrFunc_pa45d001
Imports PrFunc_pa45d001.GeneralUse

''' <summary>The panels, opened through their factories on the simulated device.</summary>
Public Class CPanelTests

    ''' <summary>Opens the panel of a_Function as the frame does: by name, in CFunctionCalls or CMethods.</summary>
    Private Function Open(ByVal a_Function As String, ByVal a_Args() As IFunctionArgument, ByVal a_Env As IAppEnvironment) As Control
        ' GetMethod returns Nothing when a type has no public method of that name, so If picks the
        ' CFunctionCalls method when there is one and otherwise looks in CMethods. The factory is
        ' invoked as a Shared method (no target) with the arguments and the environment, and its
        ' result is taken as the panel.
        Dim l_Method As Reflection.MethodInfo = If(GetType(CFunctionCalls).GetMethod(a_Function), GetType(CMethods).GetMethod(a_Function))
        Return CType(l_Method.Invoke(Nothing, New Object() {a_Args, a_Env}), Control)
    End Function

    ''' <summary>
    ''' Find searches the panel's whole control tree and takes the first control named lblStatus.
    ''' </summary>
    Private Function Status(ByVal a_Panel As Control) As String
        Return Find(a_Panel, "lblStatus").Text
    End Function

    <Theory>
    <InlineData("ViewMeasurement_2")>
    <InlineData("ViewIdentAndMaintenance")>
    <InlineData("ViewAlarms")>
    Public Sub ViewingPanelReadsItsArgumentsOnOpen(ByVal a_Function As String)
        ' Bound puts "1" and "2" in the arguments and in device items I0 and I1. I1 is then
        ' changed to 2.5 before opening, so seeing 2.5 in the grid shows the panel read the device
        ' rather than the argument's own value.
        Dim l_Env As CAppEnvironment = NewEnv()
        Dim l_Args() As IFunctionArgument = Bound(l_Env, "1", "2")
        Device(l_Env).SetItem("I1", "2.5", False)
        Dim l_Panel As Control = Open(a_Function, l_Args, l_Env)
        ' Row 2 holds A1, the second argument: column 0 has its name and column 1 its value.
        Assert.Equal("A1", Grid(l_Panel)(2, 0))
        Assert.Equal("2.5", Grid(l_Panel)(2, 1))
        Assert.False(Find(l_Panel, "btnWrite").Visible)
        CType(l_Panel, IExternGUIControl).Close()
    End Sub

    <Theory>
    <InlineData("DoSimulation_AI")>
    <InlineData("ParameterProtection")>
    <InlineData("ConversionSetup")>
    <InlineData("EmptySpectrumSetup_2")>
    Public Sub EditingPanelWritesTheEditedValues(ByVal a_Function As String)
        Dim l_Env As CAppEnvironment = NewEnv()
        Dim l_Panel As Control = Open(a_Function, Bound(l_Env, "1", "2", "3"), l_Env)
        ' Changes the value of A1 (row 2) to "5". A0 is left at "1", and the second assert checks
        ' that I0 still holds it after the write.
        Grid(l_Panel)(2, 1) = "5"
        Click(l_Panel, "btnWrite")
        ' The write runs without blocking the click; btnWrite comes back on when it ends, so
        ' waiting for it is the sign the device items can be checked.
        WaitFor(Function() Find(l_Panel, "btnWrite").Enabled)
        Assert.Equal("5", Device(l_Env).GetItem("I1"))
        Assert.Equal("1", Device(l_Env).GetItem("I0"))
    End Sub

    <Fact>
    Public Sub ParameterProtectionLeavesTheHardwareProtectionUnwritten()
        Dim l_Env As CAppEnvironment = NewEnv()
        Dim l_Panel As Control = Open("ParameterProtection", Bound(l_Env, "1", "0", "1"), l_Env)
        ' Row 1 (A0) is edited from 1 to 0 and row 2 (A1) to 2457. Afterwards I0 still reads "1"
        ' while I1 takes 2457.
        Grid(l_Panel)(1, 1) = "0"
        Grid(l_Panel)(2, 1) = "2457"
        Click(l_Panel, "btnWrite")
        WaitFor(Function() Find(l_Panel, "btnWrite").Enabled)
        Assert.Equal({"1", "2457"}, {Device(l_Env).GetItem("I0"), Device(l_Env).GetItem("I1")})
    End Sub

    <Fact>
    Public Sub ADeviceErrorEndsTheTransactionAndTurnsTheButtonsBackOn()
        Dim l_Env As CAppEnvironment = NewEnv()
        Dim l_Args() As IFunctionArgument = Bound(l_Env, "1", "2")
        ' A1 is bound to an item the simulated device has no answer for, so the read on open
        ' fails.
        CType(l_Args(1), CFunctionArgument).CommunicationItem = "Unknown"
        Dim l_Panel As Control = Open("DoSimulation_AI", l_Args, l_Env)
        ' No WaitFor comes before these asserts, so the failure's status and the re-enabled
        ' buttons must already be there when the factory returns.
        Assert.Equal("The device did not answer Unknown.", Status(l_Panel))
        Assert.True(Find(l_Panel, "btnUpdate").Enabled)
        Assert.True(Find(l_Panel, "btnWrite").Enabled)
    End Sub

    Private Function ErrorHistoryArgs(ByVal a_Env As IAppEnvironment) As IFunctionArgument()
        ' 0 service access, 1 reset, 2 error count 2, then 2 counters and 2 timestamps.
        Dim l_Args() As IFunctionArgument = Bound(a_Env, "1", "0", "2", "5", "7", "3600", "0")
        Device(a_Env).SetItem("I1", "0", True)
        CType(l_Args(2), CFunctionArgument).CommunicationItem = ""
        Return l_Args
    End Function

    <Fact>
    Public Sub ErrorHistoryReadsOnOpenAndResetReadsAgain()
        Dim l_Env As CAppEnvironment = NewEnv()
        Dim l_Panel As Control = Open("ViewErrorHistory", ErrorHistoryArgs(l_Env), l_Env)
        ' Rows 1 and 2 show A3 and A4 with counters 5 and 7. The timestamp of 0 leaves its cell
        ' empty, while 3600 fills row 1's cell. The counters are read through CStr because the
        ' cells hold numbers.
        Assert.Equal({"A3", "5", "A4", "7", ""}, {Grid(l_Panel)(1, 0), CStr(Grid(l_Panel)(1, 1)), Grid(l_Panel)(2, 0), CStr(Grid(l_Panel)(2, 1)), Grid(l_Panel)(2, 2)})
        Assert.NotEqual("", CStr(Grid(l_Panel)(1, 2)))

        ' Zeroing the counter on the device first lets the grid's 0 after the reset show that the
        ' panel read the counters again.
        Device(l_Env).SetItem("I3", "0", False)
        Click(l_Panel, "btnResetErrRec")
        WaitFor(Function() Find(l_Panel, "btnResetErrRec").Enabled)
        ' The cell holds an Integer, so it is compared with 0 and not with "0".
        Assert.Equal(0, Grid(l_Panel)(1, 1))
    End Sub

    <Fact>
    Public Sub ErrorHistoryResetRefusesWithoutServiceAccess1()
        Dim l_Env As CAppEnvironment = NewEnv()
        Dim l_Args() As IFunctionArgument = ErrorHistoryArgs(l_Env)
        Dim l_Panel As Control = Open("ViewErrorHistory", l_Args, l_Env)
        ' Service access is dropped only after the panel has opened, so the check must use the
        ' argument's value at click time.
        l_Args(0).Value = "0"
        Device(l_Env).SetItem("I3", "0", False)
        Click(l_Panel, "btnResetErrRec")
        ' The refusal goes through the environment's message before the click returns, so no
        ' WaitFor is needed. Row 1 keeps 5 even though I3 is now 0, which shows no read followed.
        Assert.StartsWith("Resetting the error records needs service access.", l_Env.LastMessage)
        Assert.Equal(5, Grid(l_Panel)(1, 1))
    End Sub

    <Fact>
    Public Sub ShowBMCPShowsTheFieldsOfTheParameterSet()
        Dim l_Env As CAppEnvironment = NewEnv()
        Dim l_Args() As IFunctionArgument = Bound(l_Env, "")
        ' The parameter set is placed in I0 after Bound, so only the device item, not the
        ' argument's empty value, carries it. The second piece is cut to its first 28 characters.
        Device(l_Env).SetItem("I0", "0024" & "8000F4000000000000000000000000".Substring(0, 28) & "000E" & "8801010B123400" & "AABBCCDD01" & "000200020002", False)
        Dim l_Panel As Control = Open("ViewBMCP", l_Args, l_Env)
        Assert.Equal({"80", "F4", "1234", "AABBCCDD01"}, {Grid(l_Panel)(1, 1), Grid(l_Panel)(2, 1), Grid(l_Panel)(3, 1), Grid(l_Panel)(4, 1)})
    End Sub

    Private Function DiagnosisArgs(ByVal a_Env As IAppEnvironment) As IFunctionArgument()
        ' 0 update command, 1 to 11 data blocks, 12 and 13 timeouts, 14 size.
        Dim l_Values As New List(Of String) From {"0", "0102030405060708090A0B0C0D0E0F10", "11"}
        l_Values.AddRange(Enumerable.Repeat("", 9))
        ' These land at indexes 12, 13 and 14: after index 0, two data blocks and nine empty ones
        ' fill indexes 1 to 11.
        l_Values.AddRange({"200", "10", "17"})
        Dim l_Args() As IFunctionArgument = Bound(a_Env, l_Values.ToArray())
        Device(a_Env).SetItem("I0", "0", True)
        Return l_Args
    End Function

    <Fact>
    Public Sub DiagnosisReadsTheAnalysisDataBlockAndShowsItsBytes()
        Dim l_Env As CAppEnvironment = NewEnv()
        Dim l_Panel As Control = Open("ViewDiagnosis", DiagnosisArgs(l_Env), l_Env)
        ' The transfer starts on open and holds btnUpdate off until it ends.
        Assert.False(Find(l_Panel, "btnUpdate").Enabled)
        WaitFor(Function() Find(l_Panel, "btnUpdate").Enabled)
        Assert.StartsWith("Analysis data read at ", Status(l_Panel))
        ' Each row shows 16 bytes, spaced, under a four-digit hex offset: 0000 for the first block
        ' and 0010 (16) for the one byte that follows it.
        Assert.Equal({"0000", "01 02 03 04 05 06 07 08 09 0A 0B 0C 0D 0E 0F 10", "0010", "11"}, {Grid(l_Panel)(1, 0), Grid(l_Panel)(1, 1), Grid(l_Panel)(2, 0), Grid(l_Panel)(2, 1)})
        CType(l_Panel, IExternGUIControl).Close()
    End Sub

    ''' <summary>
    ''' A transfer whose update command has no item doesn't start; one whose request can't be sent
    ''' (the device takes no item Nothing) ends at once. Either ends the transaction, once: closing
    ''' the panel after it changes nothing.
    ''' </summary>
    <Theory>
    <InlineData(0, "", "The device is not connected: the transfer did not start.")>
    <InlineData(1, Nothing, "The transfer ended: ConnectionBroken.")>
    Public Sub DiagnosisEndsATransferThatFails(ByVal a_Index As Integer, ByVal a_Item As String, ByVal a_Status As String)
        Dim l_Env As CAppEnvironment = NewEnv()
        Dim l_Args() As IFunctionArgument = DiagnosisArgs(l_Env)
        CType(l_Args(a_Index), CFunctionArgument).CommunicationItem = a_Item
        Dim l_Panel As Control = Open("ViewDiagnosis", l_Args, l_Env)
        ' The label is taken before Close so its text can still be read once the panel is closed.
        Dim l_Status As Control = Find(l_Panel, "lblStatus")
        WaitFor(Function() Find(l_Panel, "btnUpdate").Enabled)
        CType(l_Panel, IExternGUIControl).Close()
        Assert.Equal(a_Status, l_Status.Text)
    End Sub

    ''' <summary>A 64-point empty spectrum of type 0; a_Points other than 64 makes it one GetES refuses.</summary>
    Private Function Spectrum(ByVal a_First As String, Optional ByVal a_Points As String = "0040") As String
        ' The header comes to 48 characters and the 64 points to 256 (a_First plus 63 copies of
        ' "0001"), 304 in all. Passing "0041" (65) as a_Points is what GetES refuses.
        Return "0098" & "01" & "00" & "02" & "03" & "0004" & "0010" & "0000" & "3F000000" & "41200000" & a_Points & "0080" & _
            a_First & String.Concat(Enumerable.Repeat("0001", 63))
    End Function

    Private Function SpectrumPanel(ByVal a_Env As IAppEnvironment, ByVal a_Spectrum As String) As Control
        ' 0 update command, 3 to 12 data blocks of 222 characters, 14 and 15 timeouts.
        Dim l_Values As New List(Of String) From {"0", "", "", a_Spectrum.Substring(0, 222), a_Spectrum.Substring(222)}
        l_Values.AddRange(Enumerable.Repeat("", 9))
        l_Values.AddRange({"10", "10"})
        Device(a_Env).SetItem("I0", "0", True)
        Dim l_Panel As Control = Open("EmptySpectrumUpDownload", Bound(a_Env, l_Values.ToArray()), a_Env)
        ' GetTempFileName creates an empty file, which lets a refused save be seen as a file still
        ' empty.
        Find(l_Panel, "txtFile").Text = IO.Path.GetTempFileName()
        Return l_Panel
    End Function

    <Fact>
    Public Sub EmptySpectrumMovesFromTheDeviceToTheFileAndBack()
        Dim l_Env As CAppEnvironment = NewEnv()
        Dim l_Panel As Control = SpectrumPanel(l_Env, Spectrum("FFFF"))
        Dim l_File As String = Find(l_Panel, "txtFile").Text
        Click(l_Panel, "btnUpdate")
        WaitFor(Function() Find(l_Panel, "btnUpdate").Enabled)
        Assert.Equal("The empty spectrum was saved to " & l_File & ".", Status(l_Panel))
        ' The file receives the spectrum exactly as its hex text, with the two device blocks
        ' joined.
        Assert.Equal(Spectrum("FFFF"), IO.File.ReadAllText(l_File))
        Assert.Equal({"PointsNum", "64", "DistanceMax", "10"}, {Grid(l_Panel)(10, 0), CStr(Grid(l_Panel)(10, 1)), Grid(l_Panel)(9, 0), CStr(Grid(l_Panel)(9, 1))})

        IO.File.WriteAllText(l_File, Spectrum("1234"))
        Click(l_Panel, "btnWrite")
        WaitFor(Function() Find(l_Panel, "btnWrite").Enabled)
        Assert.Equal("The empty spectrum was written to the device.", Status(l_Panel))
        ' Writing splits the file's 304 characters back over I3 and I4, so joining the two items
        ' gives the file's text again.
        Assert.Equal(Spectrum("1234"), Device(l_Env).GetItem("I3") & Device(l_Env).GetItem("I4"))
        CType(l_Panel, IExternGUIControl).Close()
    End Sub

    <Fact>
    Public Sub ABadEmptySpectrumIsNeitherSavedNorWritten()
        Dim l_Env As CAppEnvironment = NewEnv()
        Dim l_Panel As Control = SpectrumPanel(l_Env, Spectrum("FFFF", "0041"))
        Dim l_File As String = Find(l_Panel, "txtFile").Text
        Click(l_Panel, "btnUpdate")
        WaitFor(Function() Find(l_Panel, "btnUpdate").Enabled)
        Assert.Equal("The empty spectrum was refused: the number of points is not valid.", Status(l_Panel))
        ' The temp file is still empty, so nothing was saved for a spectrum of 65 points.
        Assert.Equal("", IO.File.ReadAllText(l_File))

        ' 300 characters are fewer than the 304 a 64-point spectrum needs.
        IO.File.WriteAllText(l_File, Spectrum("1234").Substring(0, 300))
        Click(l_Panel, "btnWrite")
        Assert.Equal("The empty spectrum was refused: the data are shorter than the spectrum size.", Status(l_Panel))
        ' I4 keeps the tail put there when the panel was built, so nothing was written.
        Assert.Equal(Spectrum("FFFF", "0041").Substring(222), Device(l_Env).GetItem("I4"))
        CType(l_Panel, IExternGUIControl).Close()
    End Sub

    ''' <summary>The empty spectrum's transfer fails as the analysis data's does (DiagnosisEndsATransferThatFails).</summary>
    <Theory>
    <InlineData(0, "", "The device is not connected: the transfer did not start.")>
    <InlineData(3, Nothing, "The transfer ended: ConnectionBroken.")>
    Public Sub EmptySpectrumEndsATransferThatFails(ByVal a_Index As Integer, ByVal a_Item As String, ByVal a_Status As String)
        Dim l_Env As CAppEnvironment = NewEnv()
        Dim l_Panel As Control = SpectrumPanel(l_Env, Spectrum("FFFF"))
        ' The argument is changed through the panel's own FunctionArguments after opening, so it
        ' takes effect only for the transfer started by the click. Index 3 is the first data
        ' block.
        CType(CType(l_Panel, JALDETO.GUI.CJaldetoAuxPrivateGUIComm).FunctionArguments(a_Index), CFunctionArgument).CommunicationItem = a_Item
        Click(l_Panel, "btnUpdate")
        WaitFor(Function() Find(l_Panel, "btnUpdate").Enabled)
        Assert.Equal(a_Status, Status(l_Panel))
        CType(l_Panel, IExternGUIControl).Close()
    End Sub

    <Fact>
    Public Sub ExportWritesTheDeviceValuesAndImportWritesThemBack()
        Dim l_Env As CAppEnvironment = NewEnv()
        Dim l_Args() As IFunctionArgument = Bound(l_Env, "1", "2")
        Dim l_Panel As Control = Open("ExportImport_3", l_Args, l_Env)
        Dim l_File As String = IO.Path.GetTempFileName()
        Find(l_Panel, "txtFile").Text = l_File
        ' I1 is changed on the device after opening, so the file's 20, not the argument's 2, shows
        ' the export read the device.
        Device(l_Env).SetItem("I1", "20", False)
        Click(l_Panel, "btnUpdate")
        WaitFor(Function() Find(l_Panel, "btnUpdate").Enabled)
        ' Each line is the argument's name, a tab and the value.
        Assert.Equal({"A0" & vbTab & "1", "A1" & vbTab & "20"}, IO.File.ReadAllLines(l_File))

        IO.File.WriteAllLines(l_File, {"A1" & vbTab & "30"})
        ' The file has no line for A0, and I0 keeps the 9 set here, so an argument missing from
        ' the file is not written over the device.
        Device(l_Env).SetItem("I0", "9", False)
        Click(l_Panel, "btnWrite")
        WaitFor(Function() Find(l_Panel, "btnWrite").Enabled)
        Assert.Equal({"9", "30"}, {Device(l_Env).GetItem("I0"), Device(l_Env).GetItem("I1")})
        CType(l_Panel, IExternGUIControl).Close()
    End Sub

    <Fact>
    Public Sub ExportEndsWhenAnItemAnswersWithAnError()
        Dim l_Env As CAppEnvironment = NewEnv()
        Dim l_Args() As IFunctionArgument = Bound(l_Env, "1", "2")
        CType(l_Args(1), CFunctionArgument).CommunicationItem = "Unknown"
        Dim l_Panel As Control = Open("ExportImport_3", l_Args, l_Env)
        Dim l_File As String = IO.Path.GetTempFileName()
        Find(l_Panel, "txtFile").Text = l_File
        Click(l_Panel, "btnUpdate")
        WaitFor(Function() Find(l_Panel, "btnUpdate").Enabled)
        ' A1, whose item the device does not answer, still gets a line with its argument value 2.
        Assert.Equal({"A0" & vbTab & "1", "A1" & vbTab & "2"}, IO.File.ReadAllLines(l_File))
        CType(l_Panel, IExternGUIControl).Close()
    End Sub

End Class
