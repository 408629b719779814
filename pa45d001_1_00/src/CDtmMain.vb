' Defines the main COM-visible DTM object, which inherits its behaviour from the Profibus DTM
' prototype base class. The constructor passes the base the folder that holds this assembly, plus
' False. The class overrides the base About dialog to show the assembly version, but only once a
' runtime context exists.
Option Strict On
Option Explicit On
<ComClass(CDtmMain.ClassId, CDtmMain.InterfaceId, CDtmMain.EventsId), _
    System.Runtime.InteropServices.ComVisible(True), _
System.Runtime.InteropServices.ProgId(CDtmMain.ProgIdId)> Public Class CDtmMain
    Inherits DtmMainLib.DtmMain.CDtmMainPrototypeProfibus

    Public Const ClassId As String = "0D1D0520-937E-4672-8BAC-9544348E59C6"
    Public Const InterfaceId As String = "88FBF136-F0A1-4b18-8855-5C0ADD871F80"
    Public Const EventsId As String = "DAD02560-FC2A-43bd-8313-16A539566258"
    Public Const ProgIdId As String = "pa45d001_1_00.CDtmMain"
#Region "Constructor"
    Public Sub New()
        ' GetInstallationPath must be Shared because VB allows no instance members in the
        ' MyBase.New arguments.
        MyBase.New(GetInstallationPath(), False)
    End Sub
#End Region
#Region "GetInstallationPath"
    Private Shared Function GetInstallationPath() As String
        Dim asmCodeBase As New Uri(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Assembly.CodeBase)
        Return System.IO.Path.GetDirectoryName(asmCodeBase.LocalPath)
    End Function
#End Region
#Region "AboutDialog"
    Public Overrides Sub AboutDialog()
        'show a dialog with the version of this DTM assembly
        Dim sAbout As String = "IKS DTM Version: "
        ' Without RTContext the message shows only the bare prefix.
        If (Not (Me.RTContext Is Nothing)) Then
            Dim version As System.Version = System.Reflection.Assembly.GetAssembly(Me.GetType).GetName.Version
            If (Not (version Is Nothing)) Then
                sAbout = sAbout & _
                    String.Format( _
                    "{0}.{1}.{2}.{3}", _
                    version.Major, _
                    version.Minor, _
                    version.Build, _
                    version.Revision _
                )
            Else
                sAbout = sAbout & "not yet accessible"
            End If
        End If

        ' The message box is shown in every case.
        MessageBox.Show(sAbout, "About IKS DTM")
    End Sub
#End Region
End Class
