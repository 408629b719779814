' Stand-in for the FDT runtime's registration services (IKS.DTM.FDT.Runtime): the catalogue of the
' DTM types announced at COM registration and the protocol each one uses, which the frame lists.
Namespace IKS.DTM.FDT.Runtime

    Public Class CRTRegisterServices

        Public Enum RTCommProtocolId
            RTCommProtocolIdBitstream
        End Enum

        Private Shared ReadOnly m_Catalogue As New Dictionary(Of String, RTCommProtocolId)

        Public Shared Sub Register(ByVal a_Type As Type, ByVal a_Protocol As RTCommProtocolId)
            m_Catalogue(a_Type.FullName) = a_Protocol
        End Sub

        Public Shared Sub Unregister(ByVal a_Type As Type)
            m_Catalogue.Remove(a_Type.FullName)
        End Sub

        ''' <summary>A copy of the catalogue: registered type name and its protocol.</summary>
        Public Shared Function GetCatalogue() As Dictionary(Of String, RTCommProtocolId)
            Return New Dictionary(Of String, RTCommProtocolId)(m_Catalogue)
        End Function

    End Class

End Namespace
