Imports PrFunc_pa45d001.GeneralUse

''' <summary>The value functions of CFunctionCalls, called as the frame calls them.</summary>
Public Class CFunctionCallsTests

    ''' <summary>
    ''' Reduces each argument to its titVisible bit, 1 or 0, joined by commas, so one string asserts
    ''' the visibility of all arguments in order.
    ''' </summary>
    Private Function Flags(ByVal a_Args() As IFunctionArgument) As String
        Return String.Join(",", a_Args.Select(Function(a) CInt(a.TreeItemFlags And TTreeItemFlags.titVisible).ToString()))
    End Function

    ''' <summary>
    ''' Joins the values in order; an empty value leaves two commas side by side, as in the
    ''' SetChannel_TOT expectation.
    ''' </summary>
    Private Function Values(ByVal a_Args() As IFunctionArgument) As String
        Return String.Join(",", a_Args.Select(Function(a) a.Value))
    End Function

    <Fact>
    Public Sub GlobalValidateSetsInitialValuesOnlyFromAZeroOdsFlag()
        ' The four arguments are a structure name, an Initialized flag, a unit-typed argument and
        ' one left empty; only the Initialized flag is "0".
        Dim l_Args() As IFunctionArgument = {New CFunctionArgument("Struct", "", "", "BasicSetup", "", "", TDataSource.ODS), _
            New CFunctionArgument("Initialized", "", "", "0", "", "", TDataSource.ODS), _
            New CFunctionArgument("LevelUnit", "", "", "", "", "unit", TDataSource.ODS), _
            New CFunctionArgument("EmptyDistance", "", "", "", "", "", TDataSource.ODS)}
        ' With the flag "0" and taken from the ODS, GlobalValidate sets it to 1, fills in unit
        ' 1010 and the value 10, and leaves the structure name untouched.
        Assert.True(CFunctionCalls.GlobalValidate(l_Args, NewEnv()))
        Assert.Equal("BasicSetup,1,1010,10", Values(l_Args))

        ' Once the flag comes from the device, nothing is filled in: the flag stays 0 and the
        ' hand-set unit 1013 is kept, while the last value still holds the 10 from the first call.
        l_Args(1) = New CFunctionArgument("Initialized", "", "", "0", "", "", TDataSource.Device)
        l_Args(2).Value = "1013"
        Assert.True(CFunctionCalls.GlobalValidate(l_Args, NewEnv()))
        Assert.Equal("BasicSetup,0,1013,10", Values(l_Args))
    End Sub

    <Fact>
    Public Sub PreWriteCheckProtectionBlocksAndWarnsOnZero()
        Dim l_Env As CAppEnvironment = NewEnv()
        ' "1" lets the write go ahead without a message; "0" blocks it and shows a two-line
        ' warning.
        Assert.True(CFunctionCalls.PreWrite_CheckProtection(Args("1"), l_Env))
        Assert.Null(l_Env.LastMessage)
        Assert.False(CFunctionCalls.PreWrite_CheckProtection(Args("0"), l_Env))
        Assert.Equal("The device is write-protected." & vbCrLf & "Deactivate the write protection before writing.", l_Env.LastMessage)
    End Sub

    <Fact>
    Public Sub PostReadAccessRightWarnsOnlyGoingOnlineWithBit80()
        Dim l_Env As CAppEnvironment = NewEnv()
        ' The warning needs both GoOnline as the current action and bit &H80 set: 128 outside
        ' GoOnline and 127 during it stay silent, and only 129 during it warns; the result is True
        ' each time.
        Assert.True(CFunctionCalls.PostRead_AccessRight(Args("128"), l_Env))
        Assert.Null(l_Env.LastMessage)
        l_Env.CurrentAction = TCurrentAction.GoOnline
        Assert.True(CFunctionCalls.PostRead_AccessRight(Args("127"), l_Env))
        Assert.Null(l_Env.LastMessage)
        Assert.True(CFunctionCalls.PostRead_AccessRight(Args("129"), l_Env))
        Assert.StartsWith("The device is write-protected: ", l_Env.LastMessage)
    End Sub

    <Fact>
    Public Sub SetResetSupressFrameMessagesCopiesTheSecondIntoTheFirst()
        Dim l_Args() As IFunctionArgument = Args("0", "1")
        ' The second argument is the source and the first the target; the function returns True.
        Assert.True(CFunctionCalls.SetResetSupressFrameMessages(l_Args, NewEnv()))
        Assert.Equal("1", l_Args(0).Value)
    End Sub

    <Fact>
    Public Sub AddTextAtStartAddsThePrefixOnlyWhenSet()
        ' The first argument switches the prefix: "1" puts the third before the fourth, and "0"
        ' returns the fourth alone.
        Assert.Equal("PRE-tag", CFunctionCalls.Add_Text_AtStart(Args("1", "", "PRE-", "tag"), NewEnv()))
        Assert.Equal("tag", CFunctionCalls.Add_Text_AtStart(Args("0", "", "PRE-", "tag"), NewEnv()))
    End Sub

    <Fact>
    Public Sub RawAsHexStringOnlineOfflineAndFallback()
        ' The arguments are a mode flag, an online raw value, an offline value with a default of
        ' "00ff00", and a length of 6.
        Dim l_Args() As IFunctionArgument = Args("1", "12deAF", "ABCDEF", "6")
        CType(l_Args(2), CFunctionArgument).DefaultValue = "00ff00"
        ' In mode 1, "12deAF" comes back upper-cased with "0x" in front; an empty raw value falls
        ' back to the third argument's default in the same form.
        Assert.Equal("0x12DEAF", CFunctionCalls.RawAsHexString(l_Args, NewEnv()))
        l_Args(1).Value = ""
        Assert.Equal("0x00FF00", CFunctionCalls.RawAsHexString(l_Args, NewEnv()))

        l_Args(0).Value = "0"
        l_Args(1).Value = "0x12DEAF"
        ' In mode 0, the "0x" prefix is stripped; "0x12DEAG" is not hex, so the third argument's
        ' value "ABCDEF" is used instead, and once that is empty too, the prefixed default is
        ' used.
        Assert.Equal("12DEAF", CFunctionCalls.RawAsHexString(l_Args, NewEnv()))
        l_Args(1).Value = "0x12DEAG"
        Assert.Equal("ABCDEF", CFunctionCalls.RawAsHexString(l_Args, NewEnv()))
        l_Args(2).Value = ""
        Assert.Equal("0x00FF00", CFunctionCalls.RawAsHexString(l_Args, NewEnv()))
    End Sub

    <Fact>
    Public Sub SetPresentationForDDReferenceShowsTheNewPairFromRevision302()
        ' The first argument holds the revision as the decimal string of &H302, which is 770.
        Dim l_Args() As IFunctionArgument = Args(CStr(&H302), "", "", "")
        Assert.True(CFunctionCalls.SetPresentationForDDReference(l_Args, NewEnv()))
        ' At &H302 the second argument is hidden and the third and fourth are shown; at &H301 it
        ' is the other way round, and the first stays visible both times.
        Assert.Equal("1,0,1,1", Flags(l_Args))
        l_Args(0).IntValue = &H301
        CFunctionCalls.SetPresentationForDDReference(l_Args, NewEnv())
        Assert.Equal("1,1,0,0", Flags(l_Args))
    End Sub

    <Fact>
    Public Sub ConvertProfileRevisionDropsOneLeadingZero()
        ' With flag 1, the decimal string of &H302 comes back as "3.02"; with flag 0, the third
        ' argument "x" is returned unchanged.
        Assert.Equal("3.02", CFunctionCalls.ConvertProfileRevision(Args("1", CStr(&H302), "x"), NewEnv()))
        Assert.Equal("x", CFunctionCalls.ConvertProfileRevision(Args("0", CStr(&H302), "x"), NewEnv()))
    End Sub

    <Fact>
    Public Sub ConvertJaldetoDateReadsTheYearLowByteFirst()
        ' The first two bytes form the year low byte first, so E8 07 is read as &H07E8; the next
        ' bytes are the month and day.
        Assert.Equal("2024-12-16", CFunctionCalls.ConvertJaldetoDate(Args("1", "", "E8070C10"), NewEnv()))
        ' A month byte of 00 gives an empty string, and flag 0 returns the raw hex unchanged.
        Assert.Equal("", CFunctionCalls.ConvertJaldetoDate(Args("1", "", "E8070010"), NewEnv()))
        Assert.Equal("E8070C10", CFunctionCalls.ConvertJaldetoDate(Args("0", "", "E8070C10"), NewEnv()))
    End Sub

    <Fact>
    Public Sub ConvertJaldetoVersionAppendsANonZeroFourthByteAsCharacter()
        ' Bytes 01 02 03 become "1.2.3"; a fourth byte of 41 is appended as the character with
        ' that code, "A", while 00 adds nothing.
        Assert.Equal("1.2.3A", CFunctionCalls.ConvertJaldetoVersion(Args("1", "", "01020341"), NewEnv()))
        Assert.Equal("1.2.3", CFunctionCalls.ConvertJaldetoVersion(Args("1", "", "01020300"), NewEnv()))
        Assert.Equal("01020341", CFunctionCalls.ConvertJaldetoVersion(Args("0", "", "01020341"), NewEnv()))
    End Sub

    <Fact>
    Public Sub PostReadPASoftwareRevisionSetsThePresentationOffline()
        ' A revision text containing " PRE " with a second argument of "0" sets the third argument
        ' from 1 to 2; without it and with "1", the third stays 1.
        Dim l_Args() As IFunctionArgument = Args("1.2.3P/ PRE 0611", "0", "1")
        Assert.True(CFunctionCalls.PostRead_PA_SoftwareRevision(l_Args, NewEnv()))
        Assert.Equal(2, l_Args(2).IntValue)
        l_Args = Args("1.2.3P/ 0611", "1", "1")
        CFunctionCalls.PostRead_PA_SoftwareRevision(l_Args, NewEnv())
        Assert.Equal(1, l_Args(2).IntValue)
    End Sub

    <Fact>
    Public Sub PostEditIdentNumberSelectorWarnsOnAChange()
        Dim l_Env As CAppEnvironment = NewEnv()
        Dim l_Args() As IFunctionArgument = Args("0")
        CType(l_Args(0), CFunctionArgument).DefaultValue = "0"
        ' No message is shown while the value equals its default "0"; after it changes to "1", the
        ' selector warning appears, and True is returned both times.
        Assert.True(CFunctionCalls.PostEdit_IdentNumberSelector(l_Args, l_Env))
        Assert.Null(l_Env.LastMessage)
        l_Args(0).Value = "1"
        Assert.True(CFunctionCalls.PostEdit_IdentNumberSelector(l_Args, l_Env))
        Assert.StartsWith("Changing the ident number selector", l_Env.LastMessage)
    End Sub

    Private Function TBSlotArgs(ByVal a_env As IAppEnvironment) As IFunctionArgument()
        ' The three bound arguments hold "1", "0" and "0", all with default "0"; device item I1
        ' starts at "1", so a written default shows up as "0".
        Dim l_Args() As IFunctionArgument = Bound(a_env, "1", "0", "0")
        For Each l_Arg As CFunctionArgument In l_Args
            l_Arg.DefaultValue = "0"
        Next
        Device(a_env).SetItem("I1", "1", False)
        Return l_Args
    End Function

    <Fact>
    Public Sub PostReadTBSlotAskedYesWritesTheDefaultToTheDevice()
        Dim l_Env As CAppEnvironment = NewEnv(DialogResult.Yes)
        Dim l_Args() As IFunctionArgument = TBSlotArgs(l_Env)
        ' The first value "1" differs from the configured "0", so the question is asked; after
        ' Yes, the default "0" is written to I1, and the function still returns False.
        Assert.False(CFunctionCalls.PostRead_TBSlot(l_Args, l_Env))
        Assert.Equal("The device's ident number (Manufacturer specific) differs from the configured one (Profile specific)." & vbCrLf & _
                     "Write the configured ident number to the device?", l_Env.LastMessage)
        Assert.Equal("0", Device(l_Env).GetItem("I1"))
    End Sub

    <Fact>
    Public Sub PostReadTBSlotAnsweredNoOrMatchingWritesNothing()
        Dim l_Env As CAppEnvironment = NewEnv(DialogResult.No)
        Dim l_Args() As IFunctionArgument = TBSlotArgs(l_Env)
        ' After No, I1 keeps "1".
        Assert.False(CFunctionCalls.PostRead_TBSlot(l_Args, l_Env))
        Assert.Equal("1", Device(l_Env).GetItem("I1"))

        ' With the first value at "0", matching, the function returns True, the second argument
        ' drops from "5" to "0", and again nothing reaches I1.
        l_Args(0).Value = "0"
        l_Args(1).Value = "5"
        Assert.True(CFunctionCalls.PostRead_TBSlot(l_Args, l_Env))
        Assert.Equal("0", l_Args(1).Value)
        Assert.Equal("1", Device(l_Env).GetItem("I1"))
    End Sub

    <Fact>
    Public Sub SetChannelAITakesTheUnitAnsweredYesOrPercent()
        ' All 21 arguments start as "9"; the second is set to "0" and the third to "250" as the
        ' range, and the fourth to the channel unit 1013.
        Dim l_Args() As IFunctionArgument = Args(Enumerable.Repeat("9", 21).ToArray())
        l_Args(1).Value = "0" : l_Args(2).Value = "250" : l_Args(3).Value = "1013"
        Assert.True(CFunctionCalls.SetChannel_AI(l_Args, NewEnv(DialogResult.Yes)))
        ' After Yes, the unit 1013 is copied into the eighth and ninth arguments and the range 0
        ' to 250 into later slots; 1.25 is 0.5 percent of 250.
        Assert.Equal("9,0,250,1013,9,9,9,1013,1013,250,0,250,0,1.25,250,250,0,0,0,0,1", Values(l_Args))

        CFunctionCalls.SetChannel_AI(l_Args, NewEnv(DialogResult.No))
        ' After No, the unit becomes 1342 and the upper range values become 100, so that value
        ' falls to 0.5, again 0.5 percent of the top.
        Assert.Equal("9,0,250,1013,9,9,9,1342,1342,250,0,100,0,0.5,100,100,0,0,0,0,1", Values(l_Args))
    End Sub

    <Fact>
    Public Sub SetChannelTOTConvertsTheFlowRangeToTotals()
        ' The fifth argument holds 1352 with a default of 1349; the sixth holds 1034.
        Dim l_Args() As IFunctionArgument = Args("0", "1", "0", "1000", "1352", "1034", "1", "", "", "", "", "", "5", "5", "", "", "5", "", "5", "5", "5")
        CType(l_Args(4), CFunctionArgument).DefaultValue = "1349"
        ' After No, the fifteenth argument stays empty.
        Assert.True(CFunctionCalls.SetChannel_TOT(l_Args, NewEnv(DialogResult.No)))
        Assert.Equal("", l_Args(14).Value)

        ' After Yes, 1034 is copied into the eleventh and twelfth arguments, 2628000 goes into the
        ' fifteenth and sixteenth, the other range slots become 0, and the last argument becomes
        ' "0".
        Assert.True(CFunctionCalls.SetChannel_TOT(l_Args, NewEnv(DialogResult.Yes)))
        Assert.Equal("0,1,0,1000,1352,1034,1,,,,1034,1034,0,0,2628000,2628000,0,0,0,0,0", Values(l_Args))
    End Sub

    <Fact>
    Public Sub SetVisibilityFailSafeShowsOnZeroAndHidesOtherwise()
        Dim l_Args() As IFunctionArgument = Args("1", "", "")
        ' Any value other than 0 hides the second and third arguments; "0" shows them, and the
        ' first stays visible throughout.
        Assert.True(CFunctionCalls.SetVisibilityFailSafe(l_Args, NewEnv()))
        Assert.Equal("1,0,0", Flags(l_Args))
        l_Args(0).Value = "0"
        CFunctionCalls.SetVisibilityFailSafe(l_Args, NewEnv())
        Assert.Equal("1,1,1", Flags(l_Args))
    End Sub

    <Fact>
    Public Sub UpdateChannelUnitConvertsTheRecordsOfTheChannelUnit()
        ' One channel unit, then a 17-argument record of the channel unit and a 14-argument one of another.
        Dim l_Values As New List(Of String) From {"1013", "", "1010", "1013", "1", "1013", "0", "", "1013", "", "", "500", "2000"}
        l_Values.AddRange(Enumerable.Repeat("", 10))
        l_Values.AddRange({"1", "", "1013", "", "", "700", "800"})
        l_Values.AddRange(Enumerable.Repeat("", 7))
        Dim l_Args() As IFunctionArgument = Args(l_Values.ToArray())
        ' Only this argument is unit-typed, so it takes the new unit 1010 instead of being
        ' converted as a number.
        CType(l_Args(5), CFunctionArgument).ArgumentType = "unit"
        Assert.True(CFunctionCalls.UpdateChannelUnit(l_Args, NewEnv()))
        ' In the channel-unit record, 500 and 2000 in 1013 (factor 0.001) become 0.5 and 2 in 1010
        ' (factor 1); the other record keeps 700 and 800.
        Assert.Equal({"1010", "1010", "0.5", "2", "700", "800"}, {l_Args(3).Value, l_Args(5).Value, l_Args(11).Value, l_Args(12).Value, l_Args(28).Value, l_Args(29).Value})
    End Sub

    <Fact>
    Public Sub UpdateFBUnitConvertsAfterTheQuestionAndKeepsTheHysteresis()
        Dim l_Env As CAppEnvironment = NewEnv(DialogResult.Yes)
        ' The fifth argument is the target unit 1000 and the sixth the source 1001; the second
        ' argument "0" makes the function ask first.
        Dim l_Args() As IFunctionArgument = Args("", "0", "", "", "1000", "1001", "", "", "20", "30", "2", "40", "50", "60", "70", "80")
        Assert.True(CFunctionCalls.UpdateFBUnit(l_Args, l_Env))
        ' With 1001's offset of 273.15 and factor 1, 20 becomes 293.15 in 1000, and the same holds
        ' for each converted value, while the hysteresis "2" in the eleventh slot is kept and the
        ' source takes the target unit.
        Assert.Equal(",0,,,1000,1000,,,293.15,303.15,2,313.15,323.15,333.15,343.15,353.15", Values(l_Args))
        Assert.Equal("Would you like to convert the values to the new unit?", l_Env.LastMessage)

        l_Args(4).Value = "1002"
        ' Converting 1000 to 1002 leaves the hysteresis "2" as it was and reports this in a
        ' message.
        CFunctionCalls.UpdateFBUnit(l_Args, l_Env)
        Assert.Equal("2", l_Args(10).Value)
        Assert.Equal("The hysteresis could not be converted to the new unit and was left as it was.", l_Env.LastMessage)

        l_Args(4).Value = "1000"
        l_Env.Answer = DialogResult.No
        ' After No, nothing changes, so the source unit stays at 1002 from the previous call.
        CFunctionCalls.UpdateFBUnit(l_Args, l_Env)
        Assert.Equal("1002", l_Args(5).Value)
    End Sub

    <Fact>
    Public Sub UpdateFBUnitWithoutTheQuestionConvertsSixValuesFromArgs6()
        Dim l_Env As CAppEnvironment = NewEnv(DialogResult.No)
        ' With the second argument "1" there is no question; 1000 to 6000 in 1013 become 1 to 6 in
        ' 1010, and the seventh value 7000 is left alone.
        Dim l_Args() As IFunctionArgument = Args("", "1", "", "", "1010", "1013", "1000", "2000", "3000", "4000", "5000", "6000", "7000")
        Assert.True(CFunctionCalls.UpdateFBUnit(l_Args, l_Env))
        Assert.Equal(",1,,,1010,1010,1,2,3,4,5,6,7000", Values(l_Args))
        Assert.Null(l_Env.LastMessage)
    End Sub

    <Fact>
    Public Sub GetDefaultOutScaleAIUsesPercentOrTheRange()
        ' For unit 1342, the first flag picks "100.0" or "0.0"; for any other unit, such as 1010,
        ' it picks the seventh argument "8" or the eighth "2".
        Assert.Equal("100.0", CFunctionCalls.GetDefault_OutScale_AI(Args("1", "", "", "", "1342", "", "8", "2"), NewEnv()))
        Assert.Equal("0.0", CFunctionCalls.GetDefault_OutScale_AI(Args("0", "", "", "", "1342", "", "8", "2"), NewEnv()))
        Assert.Equal("8", CFunctionCalls.GetDefault_OutScale_AI(Args("1", "", "", "", "1010", "", "8", "2"), NewEnv()))
        Assert.Equal("2", CFunctionCalls.GetDefault_OutScale_AI(Args("0", "", "", "", "1010", "", "8", "2"), NewEnv()))
    End Sub

    <Fact>
    Public Sub GetDefaultAlarmHysAIIsAPositivePercentOfTheSpan()
        ' 0.5 percent of the span from 0 to 200 gives 1.
        Assert.Equal("1", CFunctionCalls.GetDefault_AlarmHys_AI(Args("0.5", "", "", "", "", "", "", "", "0", "200"), NewEnv()))
    End Sub

    <Fact>
    Public Sub GetLinkedValueReturnsTheFirstValue()
        Assert.Equal("42.5", CFunctionCalls.GetLinkedValue(Args("42.5"), NewEnv()))
    End Sub

    <Fact>
    Public Sub GetValueFromRangeIsSignedAndGetAbsValueFromRangePositive()
        ' The same three values give -10 from the signed form and 10 from the absolute one.
        Assert.Equal("-10", CFunctionCalls.GetValue_FromRange(Args("10", "120", "20"), NewEnv()))
        Assert.Equal("10", CFunctionCalls.GetAbsValue_FromRange(Args("10", "120", "20"), NewEnv()))
    End Sub

    <Fact>
    Public Sub ConvertToOtherUnitsFillsEachPairFromTheSameSource()
        ' Each unit-and-value pair after the source is filled from 2 in 1010: 2 / 0.001 gives 2000
        ' in 1013, and 2 / 0.01 gives 200 in 1012.
        Dim l_Args() As IFunctionArgument = Args("", "1010", "2", "1013", "", "1012", "")
        Assert.True(CFunctionCalls.ConvertToOtherUnits(l_Args, NewEnv()))
        Assert.Equal(",1010,2,1013,2000,1012,200", Values(l_Args))

        Dim l_Env As CAppEnvironment = NewEnv()
        ' A unit without a value slot after it makes the call fail with a message.
        Assert.False(CFunctionCalls.ConvertToOtherUnits(Args("", "1010", "2", "1013"), l_Env))
        Assert.NotNull(l_Env.LastMessage)
    End Sub

    <Fact>
    Public Sub GetDefaultLimTOTConvertsFlowToTotal()
        Dim l_Args() As IFunctionArgument = Args("", "1", "1348", "1349", "1038", "1034", "1")
        ' The result is 2628000000, and the second and third arguments keep "1" and "1348".
        Assert.Equal("2628000000", CFunctionCalls.GetDefault_Lim_TOT(l_Args, NewEnv()))
        Assert.Equal("1,1348", l_Args(1).Value & "," & l_Args(2).Value)
    End Sub

    <Fact>
    Public Sub GetBMCPReadsTheDefaultParameterSet()
        ' Even with no arguments, the call returns True.
        Assert.True(CFunctionCalls.GetBMCP(Args(), NewEnv()))
    End Sub

    <Fact>
    Public Sub VerifyConversionTableChecksSizeAndRange()
        Dim l_Env As CAppEnvironment = NewEnv()
        ' The checks pass with 3 entries of 3 when the entry 10 lies within 2 to 10, and also with
        ' an entry count of 0.
        Assert.True(CFunctionCalls.VerifyConversionTable(Args("1", "3", "3", "", "10", "2", "10"), l_Env))
        Assert.True(CFunctionCalls.VerifyConversionTable(Args("1", "0", "3", "", "10", "2"), l_Env))
        Assert.Null(l_Env.LastMessage)

        ' A count of 2 where 3 are required fails with the entry-count message; an entry of 11
        ' above 10 fails with the range message.
        Assert.False(CFunctionCalls.VerifyConversionTable(Args("1", "2", "3", "", "10", "2"), l_Env))
        Assert.Equal("The conversion table must have 3 entries.", l_Env.LastMessage)
        Assert.False(CFunctionCalls.VerifyConversionTable(Args("1", "3", "3", "", "10", "2", "11"), l_Env))
        Assert.Equal("A value of the conversion table lies outside the measuring range.", l_Env.LastMessage)

        l_Env.LastMessage = Nothing
        ' A first argument of "0" returns False without any message.
        Assert.False(CFunctionCalls.VerifyConversionTable(Args("0", "3", "3", "", "10", "11"), l_Env))
        Assert.Null(l_Env.LastMessage)
    End Sub

    <Fact>
    Public Sub SetStatusModeSetsTheFlagAfterEightUserParameterCharacters()
        Const C_Std As String = "8000F4000000000000000000000000"
        Dim l_Args() As IFunctionArgument = Args("1", "0025" & C_Std.Substring(0, 28) & "000F" & "8801010B123400" & "AABBCCDD1122" & "000200020002")
        Assert.True(CFunctionCalls.SetStatusMode(l_Args, NewEnv()))
        ' Eight characters after the marker, the flag byte 01 replaces "1122", one byte fewer, and
        ' both the leading 0025 and the later 000F drop by one to match.
        Assert.Equal("0024" & C_Std.Substring(0, 28) & "000E" & "8801010B123400" & "AABBCCDD01" & "000200020002", l_Args(1).Value)

        Dim l_Env As CAppEnvironment = NewEnv()
        ' A string holding only "0025" ends in an exception, which is caught and reported as a
        ' message, and the call returns False.
        Assert.False(CFunctionCalls.SetStatusMode(Args("1", "0025"), l_Env))
        Assert.StartsWith("Exception occured in", l_Env.LastMessage)
    End Sub

End Class
