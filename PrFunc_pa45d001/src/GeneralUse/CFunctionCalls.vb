' Provides shared functions that the device host calls with an array of function arguments and an
' environment interface, reading and writing each argument by its position in the array. They
' cover initial values loaded from a data-model table, read and write hooks that warn through
' message boxes, text formatting of hex, revision, date and version values, and unit changes. The
' unit-change functions gather chosen arguments into a smaller array and hand it to
' CUnitConversion.DoUnitConversion, then copy or restore values around that call. Other functions
' rewrite a slave parameter string through CSlaveBMCP, or return new GUI controls built from the
' same arguments. The class keeps no fields, so all state lives in the argument objects, and the
' index layout each function expects must match how the caller fills the array.
Imports IXRIRIO.TurboDataSet
Imports ICS.DTM.Comm_PB.BMCP
Imports JALDETO.Conversion
Imports JALDETO.Conversion.General
Imports JALDETO.GUI

Imports System.Reflection
Imports PrFunc_pa45d001.GUI
Imports PrFunc_pa45d001.GUI.Simulation
Imports PrFunc_pa45d001.GUI.Diagnosis
Imports PrFunc_pa45d001.GUI.Measurement
Imports PrFunc_pa45d001.GUI.History
Imports PrFunc_pa45d001.GUI.IdentAndMaint
Imports PrFunc_pa45d001.GUI.ParaProtection
Imports PrFunc_pa45d001.GUI.Alarms
Imports PrFunc_pa45d001.GUI.BMCP

Namespace GeneralUse
Public Class CFunctionCalls

    ''' <summary>
    ''' Loads initial values only when the second argument comes from the ODS data source and still
    ''' holds 0. Any other source, or any nonzero value, leaves the arguments alone. The function
    ''' returns True in every case, so it never rejects the data.
    ''' </summary>
    Public Shared Function GlobalValidate( _
        ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
        ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment _
        ) As Boolean

        ' Init values
        If a_args(1).DataSource = IKS.DTM.PrivateFunctions.TDataSource.ODS AndAlso a_args(1).DoubleValue = 0 Then

            SetInitialValues(a_args, a_env)

        End If

        Return True

    End Function

    ''' <summary>
    ''' Fills every argument after the first with a value looked up in the data model. Index 0
    ''' carries the structure name rather than a value, so a name of "X" selects the table
    ''' "STRUCT_X".
    ''' </summary>
    Friend Shared Sub SetInitialValues( _
        ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
        ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)

        Dim l_Table As CTurboDataTable
        l_Table = CUtils.GetTable("DTMDataModel.xml", "STRUCT_" & a_args(0).Value, a_env)

        Dim l_Index As Integer
        ' Starts at 1 because index 0 names the table and must not be overwritten. For each
        ' argument the lookup asks CUtils.GetItem for the "InitialValue" column, keyed on "Item
        ' ID" equal to "&" followed by that argument's ID.
        For l_Index = 1 To a_args.Length - 1

            a_args(l_Index).Value = CUtils.GetItem(l_Table, "InitialValue", "Item ID", "&" & a_args(l_Index).ID)

        Next

    End Sub

    ''************************************************************************************************
    ''* Name        : PreWrite_CheckProtection
    ''* Abstract    : Den Vorgang der Protection Change überprüfen
    ''* Input       : a_args: item list, a_env: DTM Env. interface
    ''* Return      : true: availabe, false: not availabe,
    ''* Date        : 04. August 2004
    ''************************************************************************************************
    Public Shared Function PreWrite_CheckProtection( _
       ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
       ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean

        '23.09.2010, Parameter protection; Change has to be saved: The check of ParameterProtection has to be handled by DTM 775 new (IKS_Dtm3PrivateFunctions.dll 1.2.4.0)
        'INS BEGIN
        If a_args(0).IntValue = 0 Then
            ' Any nonzero value in the first argument lets the write go ahead. A value of 0 shows
            ' the warning and returns False, which refuses the write.
            CUtils.FrameMessage(a_env, "$msg_DeactivateWriteProtection", "$cap_ParameterProtection", _
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            PreWrite_CheckProtection = False
        Else
            PreWrite_CheckProtection = True
        End If
        'INS END

    End Function

    Public Shared Function PostRead_AccessRight( _
    ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
    ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean

        '23.09.2010, Parameter protection; The parameter protection check is not valid when reading the data (connecting)
        'INS BEGIN
        Dim l_protection As Integer
        ' Always returns True, so reading and connecting go on. The check only decides whether a
        ' warning is shown.
        l_protection = a_args(0).IntValue

        ' Warns only while going online and only when bit value 128 is set in the protection word.
        ' For example, 0x80 gives 128 And 128 = 128, which is nonzero, so the message appears;
        ' 0x7F gives 0, so no message is shown.
        If a_env.CurrentAction = IKS.DTM.PrivateFunctions.TCurrentAction.GoOnline AndAlso ((l_protection And 128) <> 0) Then
            CUtils.FrameMessage(a_env, "$msg_WritingIsImpossible", "$cap_ParameterProtection", _
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
        'INS END

        Return True

    End Function

    Public Shared Function SetResetSupressFrameMessages( _
       ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
       ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean

        Dim l_Target As IKS.DTM.PrivateFunctions.IFunctionArgument
        Dim l_Source As IKS.DTM.PrivateFunctions.IFunctionArgument

        l_Target = a_args(0)
        l_Source = a_args(1)

        ' Copies the text Value of the second argument into the first. Any conversion to a number
        ' is left to the target argument object. The function returns True in every case.
        l_Target.Value = l_Source.Value

        Return True

    End Function

    Public Shared Function Add_Text_AtStart(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                            ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As String

        ' A nonzero flag puts the third argument's text in front of the fourth, so "AB" and "12"
        ' give "AB12". With a zero flag only the fourth argument is returned. The second argument
        ' is never read.
        If a_args(0).IntValue <> 0 Then
            Return a_args(2).Value & a_args(3).Value
        Else
            Return a_args(3).Value
        End If

    End Function

    Public Shared Function RawAsHexString(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                        ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As String

        Dim l_RcvValue As String
        l_RcvValue = a_args(1).Value                            '12deAF
        Dim l_MinLength As Integer
        ' The expected length is the "0x" prefix plus the digit count in the fourth argument. With
        ' 6 digits that gives 8, matching the sample "0x12DEAF".
        l_MinLength = "0x".Length + a_args(3).IntValue          '8

        Dim l_Error As Boolean
        Dim l_ValueID As String

        l_Error = False
        ' A nonzero first argument marks the online case: the received text is upper-cased and
        ' given a "0x" prefix. An empty received text counts as an error.
        If a_args(0).IntValue <> 0 Then
            'GoOnline
            If l_RcvValue = "" Then
                l_Error = True
            Else
                l_ValueID = "0x" & l_RcvValue.ToUpper       '0x12DEAF
            End If

        Else
            ' Offline, the received text is accepted only if it has exactly the expected length,
            ' starts with a lower-case "0x" (the check is case-sensitive, so "0X12DEAF" fails),
            ' and the rest passes CUtils.IsValidHexString. The prefix is then removed, so
            ' "0x12DEAF" returns "12DEAF".
            If (l_RcvValue.Length = l_MinLength AndAlso l_RcvValue.StartsWith("0x") AndAlso CUtils.IsValidHexString(l_RcvValue.Remove(0, 2))) Then
                l_ValueID = l_RcvValue.Remove(0, 2)
            Else
                ' When the received text is rejected, the third argument's text is used as it is.
                ' The error path applies only if that text is empty too.
                If (a_args(2).Value = "") Then
                    l_Error = True
                Else
                    l_ValueID = a_args(2).Value
                End If
            End If
        End If

        If l_Error Then
            ' On error the result is built from the third argument's DefaultValue, upper-cased,
            ' with a "0x" prefix in front.
            l_ValueID = "0x" & a_args(2).DefaultValue.ToUpper
        End If

        Return l_ValueID


    End Function


    Public Shared Function SetPresentationForDDReference( _
                    ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                    ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean
        '12.10.2010, New DDReal; Changed according specification of the new PR07 (revision nr. 0x0301 or 0x0302)
        'INS BEGIN
        If a_args(0).IntValue >= &H302 Then
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags And Not (IKS.DTM.PrivateFunctions.TTreeItemFlags.titVisible)
            a_args(2).TreeItemFlags = a_args(2).TreeItemFlags Or IKS.DTM.PrivateFunctions.TTreeItemFlags.titVisible
            a_args(3).TreeItemFlags = a_args(3).TreeItemFlags Or IKS.DTM.PrivateFunctions.TTreeItemFlags.titVisible
        Else
            a_args(1).TreeItemFlags = a_args(1).TreeItemFlags Or IKS.DTM.PrivateFunctions.TTreeItemFlags.titVisible
            a_args(2).TreeItemFlags = a_args(2).TreeItemFlags And Not (IKS.DTM.PrivateFunctions.TTreeItemFlags.titVisible)
            a_args(3).TreeItemFlags = a_args(3).TreeItemFlags And Not (IKS.DTM.PrivateFunctions.TTreeItemFlags.titVisible)
        End If
        'INS END
        Return True

    End Function

    Public Shared Function ConvertProfileRevision(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                                  ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As String

        'Reading the device should provide the same result as typed in the header:
        'the "0" in front of the revision number is removed.

        If a_args(0).IntValue <> 0 Then
            Dim l_value As String
            Dim P1 As String
            Dim P2 As String

            ' Online, the revision number is turned into hex text by CUtils.GetHexFromLong. Its
            ' first two and next two characters become the major and minor parts, so the text must
            ' have at least four characters.
            l_value = CUtils.GetHexFromLong(a_args(1).IntValue, 4, True)

            P1 = l_value.Substring(0, 2)
            P2 = l_value.Substring(2, 2)

            ' Drops a single leading zero from the major part only. "0302" becomes "3.02", while
            ' "1002" stays "10.02".
            If (P1.StartsWith("0")) Then
                P1 = P1.Remove(0, 1)
            End If
            Return P1 & "." & P2

        Else
            ' Offline, the stored text in the third argument is returned unchanged.
            Return a_args(2).Value
        End If

    End Function

    Public Shared Function ConvertJaldetoDate(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                             ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As String


        Dim DT As String = a_args(2).Value

        If a_args(0).IntValue <> 0 Then

            ' The year is built low byte first: the byte at offset 2 is multiplied by 256 and the
            ' byte at offset 0 is added. For example, bytes 0x10 and 0x01 give 1*256+16 = 272.
            ' Month and day come from offsets 4 and 6.
            Dim Y As Integer = (CUtils.HexToByte(DT, 2) * 256) + CUtils.HexToByte(DT, 0)
            Dim M As Integer = CUtils.HexToByte(DT, 4)
            Dim D As Integer = CUtils.HexToByte(DT, 6)

            ' If any of the three parts is zero, the result is an empty string. Otherwise the
            ' parts are joined with "-" and no zero padding, so month 5 and day 7 give "272-5-7".
            If Y = 0 Or M = 0 Or D = 0 Then
                Return ""
            Else
                Return Y.ToString & "-" & M.ToString & "-" & D.ToString
            End If

        Else
            Return DT

        End If


    End Function
    Public Shared Function ConvertJaldetoVersion(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                             ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As String

        Dim s As String = a_args(2).Value
        If a_args(0).IntValue <> 0 Then

            ' Online, the bytes at offsets 0, 2 and 4 are written as decimal numbers joined by
            ' dots. For example, 0x03, 0x06 and 0x01 give "3.6.1".
            Dim d As Byte = CUtils.HexToByte(s, 0)
            Dim m As Byte = CUtils.HexToByte(s, 2)
            Dim y As Byte = CUtils.HexToByte(s, 4)

            Dim k As String = d.ToString & "." & m.ToString & "." & y.ToString

            Dim i As Byte = CUtils.HexToByte(s, 6)
            ' A nonzero fourth byte is added as a character, so 0x41 turns "3.6.1" into "3.6.1A".
            ' A zero byte adds nothing. Offline, the stored text is returned unchanged.
            If i <> 0 Then k &= Chr(i)

            Return k

        Else
            Return s

        End If



    End Function

    ''************************************************************************************************
    ''* Name        : PostRead_PA_SoftwareRevision
    ''* Abstract    : 1. Application Version fuer feste Text Identification Verwendung
    ''*              2. Fuer Less Than 3.6: Application Version als Char konvertieren
    ''* Input       : a_args: item list, a_env: DTM Env. interface
    ''* Return      : true: availabe, false: not availabe,
    ''* Reference   : IECS14876
    ''* Modification: 28. Juli 2004
    ''************************************************************************************************
    Public Shared Function PostRead_PA_SoftwareRevision( _
    ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
    ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean

        'Referenzen: Dev_Project_Upgrade_PR05_PR07.doc
        '            IECS14876_Application_Software_ADIN_mittels_Remote_Lockout.doc


        Dim l_app_version_id As Integer
        l_app_version_id = 0

        '-----------------------------
        'Reading the PA_SoftwareRev
        '-----------------------------
        Dim l_ident_string As String
        l_ident_string = a_args(0).Value

        ' Ohne Going online: eine mögliche Konfliktsituation Ident&Maint im Database <=> DD des gerätes.
        If a_args(1).IntValue = 0 Then

            ' The identity text is parsed only when the second argument is 0 and the third is at
            ' most 2. In every other case the function returns True with nothing changed.
            If a_args(2).IntValue <= 2 Then

                'Identity aufgehen und die Application-Version herausholen!
                Try

                    If Not (IsNothing(l_ident_string)) Then

                        'Text Ermittlung
                        'INS BEGIN
                        If (l_ident_string.Length >= "-.-.-P/ YYMMDD".Length) Then
                            ' Only texts at least 14 characters long, the length of "-.-.-P/
                            ' YYMMDD", are trimmed. The first 7 characters are removed, then a
                            ' leading "PRE" in any letter case, then all spaces. For example,
                            ' "1.2.3P/PRE0A0B" becomes "0A0B", whose first byte is 0x0A = 10.
                            l_ident_string = l_ident_string.Remove(0, "-.-.-P/".Length)
                            If (l_ident_string.ToUpper.StartsWith("PRE")) Then
                                l_ident_string = l_ident_string.Remove(0, "PRE".Length)
                            End If

                            l_ident_string = l_ident_string.Replace(" ", "")
                        End If
                        'INS END

                        l_app_version_id = CUtils.HexToByte(l_ident_string, 0)
                    End If
                Catch ex As Exception
                    ' Any failure while parsing, such as text that is not hex, leaves the version
                    ' id at 0 instead of ending the read.
                    l_app_version_id = 0
                End Try

                'Verschiedene Darstellung V3.6 und oberes Vorhaben.
                If l_app_version_id > &H5 Then
                    a_args(2).IntValue = 2  'In DB selber
                Else
                    a_args(2).IntValue = 2  'In DB selber
                End If

            End If


        End If

        ' Returns True on every path, so this post-read hook never rejects the value that was
        ' read.
        Return True
    End Function

    Public Shared Function PostEdit_IdentNumberSelector(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                           ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean

        ' Compares the current Value with DefaultValue as text, so even a change in formatting
        ' counts as a change. The warning is only informative: the function still returns True and
        ' the edit is kept.
        If (a_args(0).Value <> a_args(0).DefaultValue) Then
            CUtils.FrameMessage(a_env, "$msg_ChangingIdentNum", "$cap_Warning", _
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If

        Return True

    End Function

#Region "TB Slot"

    Public Shared Function PostRead_TBSlot( _
    ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
    ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean

        ' CInt turns DefaultValue into an integer and throws if that text is not numeric. Equal
        ' values fall to the Else branch, which resets the second argument to its default.
        If a_args(0).IntValue <> CInt(a_args(0).DefaultValue) Then

            'Wert an der Schnittstelle ungleich Wert im Datenbasis ?

            If a_args(1).IntValue = CInt(a_args(1).DefaultValue) Then
                'Neuer Wert im GUI nicht editiert!

                'Ident bereits geändert -> Eine Fehlermeldung wird aufgehen mit der Möglichkeit
                'zu entscheiden: "Neue Wert ins Gerät eintragen oder nicht".
                'Hat der Benutzer Ja gewählt, wird gleichzeitig die neue Messumformer Parametrierung
                'übertragen.

                'HINT 24.08.2010 diese Logik is angepasst zu <IECS18780 Protection change when connecting without saving (FW.Fin)>
                'Eine Connect Offline Meldung darf nicht aufgehen. Änderungen sollen nicht nuru Database sondern gleichzeitig
                'auch im Gerät mitgegeben werden.)

                Dim l_translator As CJaldetoPrivateGUITranslator = New CJaldetoPrivateGUITranslator(a_env)
                ' The dictionary has to be added and translated for the host language before
                ' GetEntry can return any text in that language.
                l_translator.AddDictionaryFile("PrFunc_pa45d001")
                l_translator.RunTranslation(a_env.Language)
                Dim l_message As String

                ' Each entry key is built from the slot value. A Value of "3" reads
                ' "Ident_Number_TBSlot_3", and the same pattern with DefaultValue gives the name
                ' of the default.
                Dim l_ident_new_value As String = l_translator.GetEntry("Ident_Number_TBSlot" & "_" & a_args(0).Value)
                Dim l_ident_def_value As String = l_translator.GetEntry("Ident_Number_TBSlot" & "_" & a_args(0).DefaultValue)

                ' The new name fills {0} and the default name fills {1} in the translated format
                ' text.
                l_message = String.Format(l_translator.GetEntry("msg_Ident_Number_change_by_validation"), l_ident_new_value, l_ident_def_value)

                ' The Yes/No question uses the second button as its default, so pressing Enter
                ' answers No.
                Dim l_answer As DialogResult = CUtils.FrameMessage(a_env, _
                l_message, _
                "$cap_Warning", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)

                If l_answer = DialogResult.Yes Then
                    ' Only after Yes is the second argument set to the third argument's default.
                    ' That same default is then written asynchronously to the device through the
                    ' second argument's communication item.
                    a_args(1).IntValue = CInt(a_args(2).DefaultValue)

                    'HINT 26.08.2010 es darf erst nach dem Benutzer Yes ein Schreiben ins Gerät gemacht werden.
                    a_env.Communication.writeAsync(a_args(1).CommunicationItem, a_args(2).DefaultValue)
                    'HINT ENDE
                End If
                ' Returns False whether the answer is Yes or No. If the values differ but the
                ' second argument was already edited, no question is asked and the function
                ' returns True.
                Return False
            End If


        Else

        ' When the interface value already matches its default, the second argument is reset to
        ' its own default.
        a_args(1).IntValue = CInt(a_args(1).DefaultValue)

        End If

        Return True

    End Function

#End Region

#Region "SetChannel"

    Public Shared Function SetChannel_AI(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                         ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean

        '****************************************************
        'Set Default for Channel Unit correspondent with the
        '   selection of Function Block Unit
        '****************************************************

        Dim l_ADIN_Offset As Integer
        ' The offset of 4 moves the channel arguments behind the function-block arguments, so
        ' channel field n is a_args(n + 4). For example, the channel unit fields are at indices 7
        ' and 8.
        l_ADIN_Offset = 4

        'Ask the user if the unit for Channel also shall be "overwritten".
        Dim l_Set_Default_Unit_For_Channel As Boolean
        ' The first button is the default, so pressing Enter answers Yes and copies the block unit
        ' and range into the channel.
        l_Set_Default_Unit_For_Channel = CUtils.FrameMessage(a_env, _
                                                             "$msg_WouldYouLikeChannelUnit", "$cpt_SetDefault_FB", _
                                                             MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) _
                                                             = Windows.Forms.DialogResult.Yes

        'Fetching the values from UI
        Dim l_current_fb_unit_lrv, l_current_fb_unit_urv As Double
        l_current_fb_unit_lrv = a_args(1).DoubleValue
        l_current_fb_unit_urv = a_args(2).DoubleValue

        Dim l_new_channel_unit As Integer

        'Setting the value for FB unit
        a_args(6 + l_ADIN_Offset).DoubleValue = l_current_fb_unit_lrv
        a_args(5 + l_ADIN_Offset).DoubleValue = l_current_fb_unit_urv

        a_args(15 + l_ADIN_Offset).DoubleValue = 0
        a_args(16 + l_ADIN_Offset).IntValue = &H1
        a_args(14 + l_ADIN_Offset).DoubleValue = 0

        'Set the Unit according the selection of User.
        If l_Set_Default_Unit_For_Channel Then
            l_new_channel_unit = a_args(3).IntValue
        Else
            ' Answering No replaces the unit with &H53E and the range with 0 to 100.
            ' GetDefault_OutScale_AI returns the same 0.0 and 100.0 when it finds this unit.
            l_new_channel_unit = &H53E
            l_current_fb_unit_urv = 100
            l_current_fb_unit_lrv = 0
        End If

        a_args(3 + l_ADIN_Offset).IntValue = l_new_channel_unit
        a_args(4 + l_ADIN_Offset).IntValue = l_new_channel_unit
        a_args(7 + l_ADIN_Offset).DoubleValue = l_current_fb_unit_urv
        a_args(10 + l_ADIN_Offset).DoubleValue = l_current_fb_unit_urv
        a_args(11 + l_ADIN_Offset).DoubleValue = l_current_fb_unit_urv
        a_args(8 + l_ADIN_Offset).DoubleValue = l_current_fb_unit_lrv
        a_args(12 + l_ADIN_Offset).DoubleValue = l_current_fb_unit_lrv
        a_args(13 + l_ADIN_Offset).DoubleValue = l_current_fb_unit_lrv
        ' Index 13 gets 0.5 percent of the span. For example, a range of 0 to 200 gives 0.005 *
        ' 200 = 1.0, and the 0 to 100 default gives 0.5.
        a_args(9 + l_ADIN_Offset).DoubleValue = 0.005 * (l_current_fb_unit_urv - l_current_fb_unit_lrv)

        Return True

    End Function

    Public Shared Function SetChannel_TOT(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                   ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean

        '****************************************************
        'Set Default for Channel Unit correspondent with the
        'Function Block Unit
        '****************************************************


        Dim l_answered_no As Boolean = CUtils.FrameMessage(a_env, _
                                                             "$msg_WouldYouLikeSetDefaultTOT", "$cpt_SetDefault_FB", _
                                                             MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) _
                                                             = Windows.Forms.DialogResult.No

        ' Answering No returns True at once and changes nothing.
        If l_answered_no = True Then
            Return l_answered_no
        End If


        Dim l_args As IKS.DTM.PrivateFunctions.IFunctionArgument() = _
            New IKS.DTM.PrivateFunctions.IFunctionArgument(4) {}

        Dim l_TimeBaseForTotalFlow As Double
        ' The factor is 43800 times the sixth argument, so a value of 2 gives 87600.
        ' GetDefault_Lim_TOT uses the same 43800 factor.
        l_TimeBaseForTotalFlow = 43800 * a_args(6).DoubleValue

        'Get current values from UI
        Dim l_current_fb_unit_lrv, l_current_fb_unit_urv As Double
        Dim l_current_fb_unit_id As Integer
        ' Saves the block range and unit before conversion because those same objects are passed
        ' as l_args(2) to (4). They are written back at the end, so the values shown in the
        ' interface keep their state from before the call.
        l_current_fb_unit_lrv = a_args(2).DoubleValue
        l_current_fb_unit_urv = a_args(3).DoubleValue
        l_current_fb_unit_id = a_args(4).IntValue

        'new channel unit will be treated as flow unit in the next steps
        l_args(0) = a_args(1)
        l_args(1) = a_args(10)
        ' Index 10 is given the default of the unit argument as its source for conversion. The
        ' assignment at index 10 further down replaces it with the fifth argument's unit once
        ' conversion is done.
        l_args(1).Value = a_args(4).DefaultValue
        l_args(2) = a_args(4)
        l_args(3) = a_args(2)
        l_args(4) = a_args(3)
        CUnitConversion.DoUnitConversion(l_args, a_env)

        'update channel unit values!
        a_args(14).DoubleValue = l_args(4).DoubleValue * l_TimeBaseForTotalFlow
        a_args(15).DoubleValue = a_args(14).DoubleValue
        a_args(17).DoubleValue = l_args(3).DoubleValue * l_TimeBaseForTotalFlow
        a_args(16).DoubleValue = a_args(17).DoubleValue
        a_args(10).IntValue = a_args(5).IntValue
        a_args(11).IntValue = a_args(5).IntValue
        a_args(12).DoubleValue = 0
        a_args(13).DoubleValue = 0
        a_args(18).IntValue = 0
        a_args(19).IntValue = 0
        a_args(20).IntValue = 0

        'reset GUI values
        a_args(2).DoubleValue = l_current_fb_unit_lrv
        a_args(3).DoubleValue = l_current_fb_unit_urv
        a_args(4).IntValue = l_current_fb_unit_id

        Return True

    End Function

    ''************************************************************************************************
    ''* Name        : SetVisibilityFailSafe
    ''* Input       : a_args: item list, a_env: DTM Env. interface
    ''* Return      : true: availabe, false: not availabe,
    ''* Date        : 05.05.2005
    ''************************************************************************************************
    Public Shared Function SetVisibilityFailSafe( _
    ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
    ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean

        Dim l_i As Integer
        Dim l_flag As IKS.DTM.PrivateFunctions.TTreeItemFlags = IKS.DTM.PrivateFunctions.TTreeItemFlags.titVisible

        ' The loop starts at 1 because the first argument is the switch, not a target. A zero
        ' switch sets the visible bit on every later argument; any nonzero value clears it. Other
        ' flags are kept.
        For l_i = 1 To a_args.Length - 1
            If a_args(0).IntValue = 0 Then
                a_args(l_i).TreeItemFlags = a_args(l_i).TreeItemFlags Or l_flag
            Else
                a_args(l_i).TreeItemFlags = a_args(l_i).TreeItemFlags And Not l_flag
            End If
        Next

        Return True

    End Function

    'Path: Parameter->Fail Safe-> TrendDimension
    'path: parameter->Limits->Trend dimension, 08/04/13
    Public Shared Function UpdateChannelUnit( _
    ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
    ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean

        Dim l_channel_unit As Integer
        l_channel_unit = a_args(0).IntValue

        Dim l_ADIN_Offset As Integer
        Dim l_Channel_Number As Integer
        ' The fifth argument holds how many extra unit arguments follow it. Channel records
        ' therefore start at 5 plus that count, for example index 7 when the count is 2.
        l_Channel_Number = a_args(4).IntValue
        l_ADIN_Offset = 5 + l_Channel_Number

        Try

            Dim l_arg_fb_unit As IKS.DTM.PrivateFunctions.IFunctionArgument()

            ' Starts with a three-element array holding arguments 1 to 3. ReDim x(2) creates
            ' indices 0 to 2.
            ReDim l_arg_fb_unit(2)

            Dim l_index As Integer
            For l_index = 0 To 2
                l_arg_fb_unit(l_index) = a_args(l_index + 1)
            Next

            '04/09/14, 2.0.0, 0201, in case of TOT, size of new Array is > 3
            If l_Channel_Number <> 0 Then

                ' Grows the array to 3 plus the count and fills positions 3 onward from a_args(5)
                ' onward. With a count of 2, positions 3 and 4 take a_args(5) and a_args(6).
                ReDim Preserve l_arg_fb_unit(2 + l_Channel_Number)

                'Like this, because a_args contains all Channel units!
                For l_index = 3 To l_Channel_Number - 1 + 3
                    l_arg_fb_unit(l_index) = a_args(l_index + 2)
                Next

            End If

            Dim l_counter As Integer
            l_counter = l_ADIN_Offset

            While l_counter < a_args.Length

                ' Each channel record starts with a type word. Type 0 records are 17 arguments
                ' long and all others are 14, so the scan steps to the next record start by the
                ' matching length.
                If a_args(l_counter).IntValue = 0 Then

                    ' When a type 0 record's unit, two places after its start, equals the new
                    ' unit, two of its values are added. With a count of 1 the first record starts
                    ' at 6, so a match on a_args(8) adds a_args(12) and then a_args(11), and the
                    ' next record starts at 23.
                    If a_args(l_counter + 2).IntValue = a_args(0).IntValue Then
                        ' ReDim x(n) creates n + 1 elements, so passing Length + 1 grows the array
                        ' by exactly two, giving room for the pair stored below.
                        ReDim Preserve l_arg_fb_unit(l_arg_fb_unit.Length + 1)
                        l_arg_fb_unit(l_arg_fb_unit.Length - 2) = a_args(l_counter + 6)
                        l_arg_fb_unit(l_arg_fb_unit.Length - 1) = a_args(l_counter + 5)
                    End If


                    l_counter += 17

                Else
                    l_counter += 14

                End If

            End While


            CUnitConversion.DoUnitConversion(l_arg_fb_unit, a_env)

        Catch ex As Exception

            ' Any exception, such as an index past the end of a short record, is only shown to the
            ' user. The function still returns True.
            CUtils.ShowException(MethodBase.GetCurrentMethod, ex, a_env)

        End Try

        Return True

    End Function

    'Path: Sensor->Input->FC Unit, 08/04/11
    Public Shared Function UpdateFBUnit(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                        ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean

        Dim l_Fb_Unit_Offset As Integer
        l_Fb_Unit_Offset = 1

        Try

            Dim l_HysTemp As Double
            Dim l_HysTemp_Modified As Boolean = False
            Dim l_HysUnitChange As Boolean = False

            Dim l_arg_fb_unit(2) As IKS.DTM.PrivateFunctions.IFunctionArgument

            l_arg_fb_unit(0) = a_args(0)

            Dim l_source_pos As Integer
            Dim l_dest_pos As Integer

            '13/03/14, 1.1.5, Hysteresis: need to be reset when changing from %.
            If a_args(l_Fb_Unit_Offset).IntValue = 0 Then

                If CUtils.FrameMessage(a_env, "$msg_WouldYouLikeUpdateUnits", "$cpt_WouldYouLikeUpdateUnits", _
                                    MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                    Return True
                End If

                Dim l_new_unit As Integer
                Dim l_old_unit As Integer

                l_new_unit = a_args(l_Fb_Unit_Offset + 3).IntValue
                l_old_unit = a_args(l_Fb_Unit_Offset + 4).IntValue

                'Is a conversion done?
                If l_new_unit < 1004 And l_old_unit < 1004 Then
                    l_HysTemp_Modified = True
                    l_HysTemp = a_args(l_Fb_Unit_Offset + 9).DoubleValue   'HysTemp
                    'Is the source unit something else %
                    l_HysUnitChange = l_new_unit > 1001 Or l_old_unit > 1001
                End If


                l_arg_fb_unit(1) = a_args(l_Fb_Unit_Offset + 3)
                l_arg_fb_unit(2) = a_args(l_Fb_Unit_Offset + 4)

                ' In the larger layout, eight values are copied from a_args(8) onward. In the
                ' other layout, six values are copied from a_args(6) onward. Positions 0 to 2
                ' always hold the unit argument and the new and old units.
                l_source_pos = l_Fb_Unit_Offset + 7

                l_dest_pos = 8

            Else

                l_arg_fb_unit(1) = a_args(l_Fb_Unit_Offset + 3)
                l_arg_fb_unit(2) = a_args(l_Fb_Unit_Offset + 4)

                l_source_pos = l_Fb_Unit_Offset + 5

                l_dest_pos = 6
            End If

            ' ReDim with an upper bound of the value count plus 2 gives three fixed slots plus one
            ' slot per copied value. That is 11 elements for the larger layout and 9 for the
            ' other.
            ReDim Preserve l_arg_fb_unit(l_dest_pos + 2)

            Dim l_index As Integer
            For l_index = 0 To l_dest_pos - 1
                l_arg_fb_unit(l_index + 3) = a_args(l_index + l_source_pos)
            Next

            CUnitConversion.DoUnitConversion(l_arg_fb_unit, a_env)

            If l_HysTemp_Modified Then

                ' Writes the hysteresis back after conversion, so the saved value ends
                ' unconverted. When the second argument is nonzero it is never saved, so
                ' conversion may change it.
                a_args(l_Fb_Unit_Offset + 9).DoubleValue = l_HysTemp
                '11/12/14, 2.2.0, Hysteresis: do not inform user when changing from "Pressure" to "Percentage", this message is not really helpfull.
                'and "Temperature" to "Percentage".
                If l_HysUnitChange Then
                    CUtils.FrameMessage(a_env, "$msg_HysteresisNotModified", "$cpt_ConversionImpossible", _
                                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If

            End If


        Catch ex As Exception

            ' Errors are shown to the user and the function still returns True.
            CUtils.ShowException(MethodBase.GetCurrentMethod, ex, a_env)

        End Try

        Return True

    End Function


#End Region

#Region "Get Default values for adinRelatedVariables"

    Public Shared Function GetDefault_OutScale_AI(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                                ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As String

        Dim l_ReturnValue As String


        ' For unit &H53E the default is fixed at 0.0 for a zero first argument and 100.0
        ' otherwise, the same range SetChannel_AI sets. For any other unit, the text of the eighth
        ' or seventh argument is returned.
        If a_args(4).IntValue = &H53E Then
            If a_args(0).IntValue = 0 Then
                l_ReturnValue = "0.0"
            Else
                l_ReturnValue = "100.0"
            End If
        Else
            If a_args(0).IntValue = 0 Then
                l_ReturnValue = a_args(7).Value
            Else
                l_ReturnValue = a_args(6).Value
            End If
        End If

        Return l_ReturnValue

    End Function

    Public Shared Function GetDefault_AlarmHys_AI(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                                ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As String

        Dim l_AnalogPoint As Double
        ' The first argument is a percentage of the span from a_args(9) to a_args(8). Abs makes
        ' the result ignore the order of the two limits, so 0.5 of 0 to 200 and of 200 to 0 both
        ' give 1.0.
        l_AnalogPoint = a_args(0).DoubleValue / 100
        l_AnalogPoint *= (a_args(8).DoubleValue - a_args(9).DoubleValue)

        Return CUtils.AdjustDoubleToSingle(Math.Abs(l_AnalogPoint)).ToString

    End Function

    Public Shared Function GetLinkedValue(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                            ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As String

        Return a_args(0).Value


    End Function

    Public Shared Function GetValue_FromRange(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                            ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As String

        Dim l_value As Double
        l_value = a_args(0).DoubleValue / 100
        ' Same percentage of the span as above but keeps the sign. For example, 25 with a lower
        ' value of 10 and an upper value of 50 gives 0.25 * 40 = 10, and reversed limits give -10.
        l_value = l_value * (a_args(2).DoubleValue - a_args(1).DoubleValue)

        Return CUtils.AdjustDoubleToSingle(l_value).ToString

    End Function

    Public Shared Function GetAbsValue_FromRange(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                            ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As String

        Dim l_value As Double
        l_value = a_args(0).DoubleValue / 100
        l_value = l_value * (a_args(2).DoubleValue - a_args(1).DoubleValue)

        ' The absolute value is taken after multiplying, so reversed limits give the same positive
        ' result as the ordered ones.
        Return CUtils.AdjustDoubleToSingle(Math.Abs(l_value)).ToString

    End Function


    Public Shared Function ConvertToOtherUnits(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                            ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean

        Try

            Dim p_args(3) As IKS.DTM.PrivateFunctions.IFunctionArgument

            Dim l_index As Integer
            ' From index 3 the arguments are read as pairs of a unit at i and a value at i + 1. An
            ' array of 7 gives the pairs (3,4) and (5,6). With an even length, the last i + 1 is
            ' past the end; the exception is caught and the function returns False.
            For l_index = 3 To a_args.Length - 1 Step 2

                ' Each target value starts as a copy of the source value in the third argument,
                ' which is then converted from the second argument's unit to the pair's unit.
                a_args(l_index + 1).DoubleValue = a_args(2).DoubleValue
                p_args(0) = a_args(0)
                p_args(1) = a_args(l_index)
                p_args(2) = a_args(1)
                Dim l_source_unit As String
                l_source_unit = a_args(1).Value
                p_args(3) = a_args(l_index + 1)
                CUnitConversion.DoUnitConversion(p_args, a_env)
                ' Restores the source unit text after each call, so every pair converts from the
                ' same unit whatever the conversion did to that argument.
                a_args(1).Value = l_source_unit
            Next

            Return True

        Catch ex As Exception

            ' Shows the exception text with its source as the caption. Returning False then
            ' reports the conversion as failed.
            a_env.ShowMessage(ex.Message, ex.Source, _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation, _
                    MessageBoxDefaultButton.Button1)

            Return False
        End Try

    End Function

    Public Shared Function GetDefault_Lim_TOT(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                       ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As String

        Dim l_HelpParam() As IKS.DTM.PrivateFunctions.IFunctionArgument
        ReDim l_HelpParam(3)

        Dim l_default_limit As Double

        Dim lo_TimeBaseForTotalFlow As Double = 43800

        Dim l_CurrentValue As Double
        l_CurrentValue = a_args(1).DoubleValue

        Dim l_OldTargetUnit As Integer
        l_OldTargetUnit = a_args(2).IntValue

        l_HelpParam(0) = a_args(0)
        l_HelpParam(1) = a_args(3)
        l_HelpParam(2) = a_args(2)
        l_HelpParam(3) = a_args(1)

        ' The first conversion uses the fourth and third arguments as units and converts the value
        ' object a_args(1) in place through l_HelpParam(3).
        CUnitConversion.DoUnitConversion(l_HelpParam, a_env)

        ' Scales the converted value by the eighth-argument factor times 43800. For example, 2
        ' with a factor of 1 becomes 87600 before the second conversion with units a_args(4) and
        ' a_args(5).
        l_HelpParam(3).DoubleValue *= a_args(6).DoubleValue * lo_TimeBaseForTotalFlow

        l_HelpParam(1) = a_args(4)
        l_HelpParam(2) = a_args(5)

        CUnitConversion.DoUnitConversion(l_HelpParam, a_env)

        l_default_limit = CUtils.AdjustDoubleToSingle(l_HelpParam(3).DoubleValue)

        ' Puts back the value and unit saved before the two conversions, so computing a default
        ' leaves those arguments unchanged. Only the returned text carries the result.
        a_args(1).DoubleValue = l_CurrentValue
        a_args(2).IntValue = l_OldTargetUnit

        Return l_default_limit.ToString

    End Function

#End Region

#Region "Load BMCP"

    Public Shared Function GetBMCP(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                                ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean

        Dim l_slaveBMCP As New CSlaveBMCP(True)

        Dim l_str As String

        ' Each property and the serialized parameter string are read into the same local only. No
        ' argument is changed and the result is always True.
        l_str = l_slaveBMCP.Std_Sl_Flag

        l_str = l_slaveBMCP.Std_Max_Diag_Data_Len

        l_str = l_slaveBMCP.Prm_Ident_Number

        l_str = l_slaveBMCP.GetBMCP()

        Return True

    End Function

#End Region


#Region "Conversion Table"
    Public Shared Function VerifyConversionTable(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                                 ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean


        Dim l_ShowMessage As Boolean

        Try
            ' A nonzero first argument turns on the messages. Without it the function fails
            ' silently with False.
            l_ShowMessage = a_args(0).IntValue <> 0

            ' A size of 0 in the second argument skips the size check. Any other value must equal
            ' the third argument, which is also put into the message text.
            If (a_args(1).IntValue <> 0 And a_args(1).IntValue <> a_args(2).IntValue) Then

                If l_ShowMessage = True Then
                    a_env.ShowMessage(String.Format(CExtraction.GetTranslatedString(a_env, "PrFunc_pa45d001", "msg_ConvTable_TableSizeInvalid"), a_args(2).IntValue), "Conversion table", _
                             MessageBoxButtons.OK, _
                             MessageBoxIcon.Exclamation, _
                             MessageBoxDefaultButton.Button1)
                End If

                Return False
            End If

            Dim l_i As Integer

            ' Every value from index 5 onward must not exceed the limit in the fifth argument.
            ' With a limit of 100 and the values 10, 50 and 120, the check fails at 120 and
            ' returns False.
            For l_i = 5 To a_args.Length - 1

                If a_args(l_i).DoubleValue > a_args(4).DoubleValue Then
                    If l_ShowMessage Then
                        a_env.ShowMessage(CExtraction.GetTranslatedString(a_env, "PrFunc_pa45d001", "msg_ConvTable_XValueRangeInvalid"), "Conversion table", _
                             MessageBoxButtons.OK, _
                             MessageBoxIcon.Exclamation, _
                             MessageBoxDefaultButton.Button1)
                    End If
                    Return False
                End If


            Next

            Return True

        Catch

            ' Any exception returns False without a message, even when messages are switched on.
            Return False
        End Try

    End Function

#End Region

#Region "StatusMode"
    Public Shared Function SetStatusMode(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                       ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean

        Try
            Dim l_slaveBMCP As New CSlaveBMCP(True)

            ' Parses the parameter string from the second argument into the slave object. Its user
            ' parameter data is then edited and written back as a whole string.
            l_slaveBMCP.SetBMCP(a_args(1).Value)

            ' Only data at least 8 characters long is changed. The first 8 characters are kept and
            ' everything after them becomes "00" or "01". For example, "AABBCCDDEE" with a nonzero
            ' switch gives "AABBCCDD01". Shorter data leaves the argument unchanged and still
            ' returns True.
            If l_slaveBMCP.Prm_User_Prm_Data.Length >= 8 Then
                If a_args(0).IntValue = 0 Then
                    l_slaveBMCP.Prm_User_Prm_Data = l_slaveBMCP.Prm_User_Prm_Data.Substring(0, 8) & "00"
                Else
                    l_slaveBMCP.Prm_User_Prm_Data = l_slaveBMCP.Prm_User_Prm_Data.Substring(0, 8) & "01"
                End If

                a_args(1).Value = l_slaveBMCP.GetBMCP()
            End If

            Return True


        Catch ex As Exception

            Dim l_Title As String
            ' The title and message name the class, method and assembly through reflection. They
            ' still show the correct names if this code is moved elsewhere.
            l_Title = "Exception occured in " & MethodBase.GetCurrentMethod.ReflectedType.ToString _
            & "." & MethodBase.GetCurrentMethod.Name

            Dim l_ErrorMessage As String
            l_ErrorMessage = "Exception occured in " & vbCrLf & _
            "Assembly: " & Assembly.GetExecutingAssembly.ToString & vbCrLf & _
            "Function: " & MethodBase.GetCurrentMethod.ReflectedType.ToString & _
            "." & MethodBase.GetCurrentMethod.Name & vbCrLf & _
            "Exception Source: " & ex.Source & vbCrLf & _
            "Exception Message: " & ex.Message

            a_env.ShowMessage(l_ErrorMessage, l_Title, _
            MessageBoxButtons.OK, _
            MessageBoxIcon.Error, _
            MessageBoxDefaultButton.Button1)

            Return False

        End Try

    End Function

#End Region


    ''' <summary>
    ''' Each of the functions below creates a new GUI control from the unchanged argument array and
    ''' environment and returns it to the host. No argument is read or changed here.
    ''' </summary>
    Public Shared Function DoSimulation_AI(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                        ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl

        Return New CSimulation_AI(a_args, a_env)

    End Function

    Public Shared Function ViewDiagnosis(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                        ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl

        Return New CDiagnosis_2(a_args, a_env)

    End Function

    Public Shared Function ViewMeasurement_2(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                        ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl

        Return New CProfibusMeasurement(a_args, a_env)

    End Function


    Public Shared Function ViewErrorHistory(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                        ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl

        Return New CErrorHistory(a_args, a_env)

    End Function

    Public Shared Function ViewIdentAndMaintenance(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                        ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl

        Return New CIdentAndMaintenance(a_args, a_env)

    End Function

    Public Shared Function ParameterProtection(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                        ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl

        Return New CParameterProtection(a_args, a_env)

    End Function
    Public Shared Function ViewAlarms(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                        ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl

        Return New CAlarms_2(a_args, a_env)

    End Function

    Public Shared Function ViewBMCP(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                                ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl


        Return New CShowBMCP(a_args, a_env)

    End Function

End Class
End Namespace
