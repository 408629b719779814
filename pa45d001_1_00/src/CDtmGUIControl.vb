' Acts as the COM-visible control for this DTM and lets the IKS DTM runtime manage its COM
' registration. The constructor only builds the designer-defined control. The shared registration
' methods run when the assembly is registered or unregistered for COM, not on instances, and they
' pass the class type to CRTRegisterServices.
Option Strict Off
Option Explicit On
Imports IKS.DTM

<ComClass(CDtmGUIControl.ClassId, CDtmGUIControl.InterfaceId, CDtmGUIControl.EventsId), _
    System.Runtime.InteropServices.ComVisible(True), _
    System.Runtime.InteropServices.ProgId(CDtmGUIControl.ProgIdId)> _
Public Class CDtmGUIControl
    ''' <summary>
    ''' These GUIDs feed the ComClass attribute, so changing any of them changes the COM identity
    ''' that clients bind to.
    ''' </summary>
    Public Const ClassId As String = "54FC2E19-F971-41fc-9F73-9F6895DBE362"
    Public Const InterfaceId As String = "34657249-7511-4701-9C3B-5574F7283396"
    Public Const EventsId As String = "9ACFD6DA-142C-44e5-97DF-430D6148F9E4"
    Public Const ProgIdId As String = "pa45d001_1_00.CDtmGUIControl"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Attention:
    'For the automatic registration of ActiveX your control, you have to turn COM register functions
    'on in the project properties (set option in page 'Build' to 'True')

    Public ReadOnly Property AssemblyName() As String
        Get
            ' Assembly.ToString gives the full display name, including name, version, culture and
            ' public key token.
            Return System.Reflection.Assembly.GetExecutingAssembly().ToString()
        End Get
    End Property

    <System.Runtime.InteropServices.ComRegisterFunctionAttribute()> _
    Public Shared Sub RegisterFunction(ByVal t As Type)

        ' The type is recorded together with the bitstream protocol id, and UnregisterFunction
        ' later removes it by type alone.
        IKS.DTM.FDT.Runtime.CRTRegisterServices.Register( _
            t, _
            IKS.DTM.FDT.Runtime.CRTRegisterServices.RTCommProtocolId.RTCommProtocolIdBitstream _
        )
    End Sub

    <System.Runtime.InteropServices.ComUnregisterFunctionAttribute()> _
    Public Shared Sub UnregisterFunction(ByVal t As Type)

        IKS.DTM.FDT.Runtime.CRTRegisterServices.Unregister(t)

    End Sub

End Class
