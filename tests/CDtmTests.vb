Imports pa45d001_1_00

''' <summary>The DTM part as the frame uses it.</summary>
Public Class CDtmTests

    ''' <summary>
    ''' CreateObject resolves the ProgID through COM, so the class must be registered; the
    ''' installation path it reports equals the test host's base directory with a trailing forward
    ''' slash trimmed.
    ''' </summary>
    <Fact>
    Public Sub CreatedByProgIdGetsInstallationPath()
        Dim l_Dtm As CDtmMain = CType(CreateObject("pa45d001_1_00.CDtmMain"), CDtmMain)
        Assert.Equal(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c), l_Dtm.InstallationPath)
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersionOnceRTContextIsSet()
        ' A new instance has no RTContext, so the About text ends after the label; assigning any
        ' object to RTContext makes the assembly's version appear.
        Dim l_Dtm As New CDtmMain
        Assert.Equal("IKS DTM Version: ", ShowAbout(l_Dtm))
        l_Dtm.RTContext = New Object
        Assert.Equal("IKS DTM Version: " & GetType(CDtmMain).Assembly.GetName.Version.ToString(), ShowAbout(l_Dtm))
    End Sub

    ''' <summary>The text of the About box; the box is closed as soon as it is read.</summary>
    Private Function ShowAbout(ByVal a_Dtm As CDtmMain) As String
        Dim l_Text As String = Nothing
        ' A Windows Forms timer ticks on this thread through the running message loop, so it can
        ' reach the box while AboutDialog is showing it: every 50 ms it looks for the form by
        ' title, reads the non-public field, stops, and closes the form.
        Dim l_Timer As New Timer With {.Interval = 50}
        AddHandler l_Timer.Tick, Sub()
                                     For Each l_Form As Form In Application.OpenForms
                                         If l_Form.Text <> "About IKS DTM" Then Continue For
                                         l_Text = CStr(l_Form.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(l_Form))
                                         l_Timer.Stop()
                                         l_Form.Close()
                                         Exit For
                                     Next
                                 End Sub
        l_Timer.Start()
        a_Dtm.AboutDialog()
        l_Timer.Dispose()
        ' Nothing is returned when no form with that title was found.
        Return l_Text
    End Function

    <Fact>
    Public Sub RegisterAnnouncesTheBitstreamProtocolAndUnregisterWithdrawsIt()
        ' Registering records the class's full name in the runtime catalogue under the bitstream
        ' protocol ID, and unregistering removes that entry again.
        CDtmGUIControl.RegisterFunction(GetType(CDtmGUIControl))
        Dim l_Catalogue = IKS.DTM.FDT.Runtime.CRTRegisterServices.GetCatalogue
        Assert.Equal(IKS.DTM.FDT.Runtime.CRTRegisterServices.RTCommProtocolId.RTCommProtocolIdBitstream, l_Catalogue(GetType(CDtmGUIControl).FullName))
        CDtmGUIControl.UnregisterFunction(GetType(CDtmGUIControl))
        Assert.False(IKS.DTM.FDT.Runtime.CRTRegisterServices.GetCatalogue.ContainsKey(GetType(CDtmGUIControl).FullName))
    End Sub

    <Fact>
    Public Sub GuiControlHasItsSizeAndNamesItsAssembly()
        Dim l_Control As New CDtmGUIControl
        Assert.Equal(New Size(776, 640), l_Control.Size)
        Assert.StartsWith("pa45d001100, Version=", l_Control.AssemblyName)
    End Sub

End Class
