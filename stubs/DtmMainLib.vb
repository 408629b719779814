' Stand-in for the vendor's DTM base library (DtmMainLib): the PROFIBUS DTM base class that the
' frame creates, and the ActiveX user control base of the DTM's GUI. Plain stand-ins: the real
' FDT behaviour lives in the frame, which is not rebuilt here.
Namespace DtmMainLib.DtmMain

    Public MustInherit Class CDtmMainPrototypeProfibus

        Private m_InstallationPath As String

        Public Sub New(ByVal a_InstallationPath As String, ByVal a_Trace As Boolean)
            m_InstallationPath = a_InstallationPath
        End Sub

        ''' <summary>The folder the DTM was installed in, as the DTM handed it over.</summary>
        Public ReadOnly Property InstallationPath() As String
            Get
                Return m_InstallationPath
            End Get
        End Property

        ''' <summary>The frame's runtime context, set by the frame once the DTM is created.</summary>
        Public Property RTContext() As Object

        Public MustOverride Sub AboutDialog()

    End Class

End Namespace

Namespace DtmMainLib.GUI

    Public Class CJaldetoActiveXInterface
        Inherits UserControl
    End Class

End Namespace
