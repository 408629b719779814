' Stand-in for the vendor's PROFIBUS communication library (ICS.DTM.Comm_PB.BMCP): the slave's
' parameter set in the bus master, parsed from and written back to its hex string.
Namespace ICS.DTM.Comm_PB.BMCP

    ''' <summary>
    ''' The DP slave parameter set as hex text, two characters a byte, words big-endian:
    ''' Slave_Para_Len (2 bytes, counting itself), Sl_Flag, Slave_Type, Max_Diag_Data_Len,
    ''' Max_Alarm_Len, Max_Channel_Data_Length, Diag_Upd_Delay, Alarm_Mode, Add_Sl_Flag, 6 reserved
    ''' bytes, Prm_Data_Len (2, counting itself), Station_Status, WD_Fact_1, WD_Fact_2, Min_Tsdr,
    ''' Ident_Number (2), Group_Ident, User_Prm_Data (the rest of the Prm_Data), then the Cfg_Data,
    ''' Add_Tab and Slave_User_Data blocks, which are kept as they are.
    ''' </summary>
    Public Class CSlaveBMCP

        Private m_Std As String
        Private m_Prm As String
        Private m_UserPrm As String
        Private m_Tail As String

        ''' <summary>a_Default True takes the standard's start values; False leaves every byte 0.</summary>
        Public Sub New(ByVal a_Default As Boolean)
            If a_Default Then
                SetBMCP("002A" & "8000F40000000000" & "000000000000" & "000C" & "8801010B000000" & "000000" & "0002" & "0002" & "0002")
            Else
                SetBMCP("002A" & New String("0"c, 28) & "000C" & New String("0"c, 20) & "0002" & "0002" & "0002")
            End If
        End Sub

        Public ReadOnly Property Std_Sl_Flag() As String
            Get
                Return m_Std.Substring(0, 2)
            End Get
        End Property

        Public ReadOnly Property Std_Max_Diag_Data_Len() As String
            Get
                Return m_Std.Substring(4, 2)
            End Get
        End Property

        Public ReadOnly Property Prm_Ident_Number() As String
            Get
                Return m_Prm.Substring(8, 4)
            End Get
        End Property

        Public Property Prm_User_Prm_Data() As String
            Get
                Return m_UserPrm
            End Get
            Set(ByVal a_Value As String)
                m_UserPrm = a_Value.ToUpper()
            End Set
        End Property

        Public Sub SetBMCP(ByVal a_Hex As String)
            Dim l_Hex As String = a_Hex.Replace(" ", "").ToUpper()
            Dim l_PrmLen As Integer = Convert.ToInt32(l_Hex.Substring(32, 4), 16)
            m_Std = l_Hex.Substring(4, 28)
            m_Prm = l_Hex.Substring(36, 14)
            m_UserPrm = l_Hex.Substring(50, (l_PrmLen - 9) * 2)
            m_Tail = l_Hex.Substring(32 + l_PrmLen * 2)
        End Sub

        ''' <summary>The hex text again, its two length words set to the present sizes.</summary>
        Public Function GetBMCP() As String
            Dim l_Body As String = m_Std & (9 + m_UserPrm.Length \ 2).ToString("X4") & m_Prm & m_UserPrm & m_Tail
            Return (l_Body.Length \ 2 + 2).ToString("X4") & l_Body
        End Function

    End Class

End Namespace
