' Fills in the missing amount fields of one gudtURTZ line from whichever related fields it already
' carries, and loads the screen definition from an XML file. For each amount field, the intFlag of
' a fixed gudt項目Data entry says whether the line's value is used as given (1) or must be derived
' (0). The routine copies these flags into locals and sets each to 1 once its value is known, so
' later steps can build on it. Cost amounts come first, then the BUDUMI amounts, then DKIN built
' from both, then the sales-side unit prices and totals, with department data from gobjBumon and
' item data from gobjSyohn.mudtSYOHN(0). The XML reader picks the file location, deserialises the
' file and hands on to subXml_to_項目Data, closing the form if that fails.
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

Partial Public Class mFrmH0591MHA

    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Derives the amounts of gudtURTZ(intline) in place; gudt項目Data is only read, so the flags set
    ''' to 1 here last only for this call. Wherever a unit price is taken from a total by dividing
    ''' by mdecKOSU, mdecKOSU must not be zero, or the Decimal division throws
    ''' DivideByZeroException.
    ''' </summary>
    Private Sub subDKINUKIN_SYORI(ByVal intline As Integer)

        Dim intSDKIN_Flag As Integer
        Dim intSDKINS_Flag As Integer
        Dim intDKIN_Flag As Integer
        Dim intDKINS_Flag As Integer
        Dim intDKEI_Flag As Integer
        Dim intDKEIS_Flag As Integer
        Dim intUKIN_Flag As Integer
        Dim intUKINS_Flag As Integer
        Dim intURKIN_Flag As Integer
        Dim intURKINS_Flag As Integer
        Dim intUKEI_Flag As Integer
        Dim intUKEIS_Flag As Integer
        Dim intURKEI_Flag As Integer
        Dim intURKEIS_Flag As Integer
        Dim intSDKEI_Flag As Integer
        Dim intSDKEIS_Flag As Integer
        Dim intBUDUMI_P_Flag As Integer
        Dim intBUDUMI_PKEI_Flag As Integer
        Dim intBUDUMI_PKIN_Flag As Integer
        Dim intBUDUMI_KEI_Flag As Integer
        Dim intBUDUMI_KIN_Flag As Integer

        Dim blnRTN As Boolean

        ' The sng-prefixed locals are declared Decimal, like the dec-prefixed ones, so no
        ' floating-point rounding enters these sums.
        Dim sngSDKIN As Decimal
        Dim sngSDKINS As Decimal
        Dim sngBUDUMI_PKIN As Decimal
        Dim sngBUDUMI_PKEI As Decimal
        Dim sngBUDUMI_KEI As Decimal

        Dim sngUKIN As Decimal
        Dim sngUKINS As Decimal
        Dim sngURKIN As Decimal
        Dim sngURKINS As Decimal

        Dim decBUDUMI_P As Decimal
        Dim decBUDUMI_KIN As Decimal

        Dim decDKIN As Decimal
        Dim decDKINS As Decimal
        Dim decUKIN As Decimal
        Dim decURKIN As Decimal

        Dim decGenka_Rate As Decimal

        Dim decUKIN_Zei As Decimal
        Dim decUKEI_Zei As Decimal
        Dim decUKEIS_Tax As Decimal
        Dim decURKIN_Zei As Decimal
        Dim decURKEI_Zei As Decimal
        Dim decURKEI_Tax As Decimal


        ' Entries 24 to 35, 60 to 64 and 65 to 68 of gudt項目Data hold the flags for these fields; a
        ' flag of 0 means the field is computed below.
        intDKIN_Flag = gudt項目Data(24).intFlag
        intDKINS_Flag = gudt項目Data(25).intFlag
        intUKIN_Flag = gudt項目Data(26).intFlag
        intUKINS_Flag = gudt項目Data(27).intFlag
        intURKIN_Flag = gudt項目Data(28).intFlag
        intURKINS_Flag = gudt項目Data(29).intFlag
        intDKEI_Flag = gudt項目Data(30).intFlag
        intDKEIS_Flag = gudt項目Data(31).intFlag
        intUKEI_Flag = gudt項目Data(32).intFlag
        intUKEIS_Flag = gudt項目Data(33).intFlag
        intURKEI_Flag = gudt項目Data(34).intFlag
        intURKEIS_Flag = gudt項目Data(35).intFlag

        intBUDUMI_P_Flag = gudt項目Data(60).intFlag
        intBUDUMI_PKIN_Flag = gudt項目Data(61).intFlag
        intBUDUMI_PKEI_Flag = gudt項目Data(62).intFlag
        intBUDUMI_KIN_Flag = gudt項目Data(63).intFlag
        intBUDUMI_KEI_Flag = gudt項目Data(64).intFlag

        intSDKIN_Flag = gudt項目Data(65).intFlag
        intSDKINS_Flag = gudt項目Data(66).intFlag
        intSDKEI_Flag = gudt項目Data(67).intFlag
        intSDKEIS_Flag = gudt項目Data(68).intFlag

        ' Outer With: until the inner With on the line record, a leading dot means the item record
        ' gobjSyohn.mudtSYOHN(0), not the line.
        With gobjSyohn.mudtSYOHN(0)

            ' The item's DKIN and DKINS are read before any department lookup or sub商品_Clear_All
            ' below, so the fallbacks near the end use the values the item had on entry.
            decDKIN = .mdecDKIN
            decDKINS = .mdecDKINS

            '通常出荷金額計算
            '通常出荷_金額 = 通常出荷原価
            '通常出荷_金額(通貨) = 通常出荷原価(通貨)
            If intSDKIN_Flag = 1 Then
                sngSDKIN = gudtURTZ(intline).mdecSDKIN
            End If

            If intSDKINS_Flag = 1 Then
                sngSDKINS = gudtURTZ(intline).mdecSDKINS
            End If

            ' Cost fallback order is a supplied total SDKEI, then SDKINS, then a department rate
            ' or the item's own SDKIN; every branch ends with the flag set to 1.
            If intSDKIN_Flag = 0 Then

                '合計優先
                If intSDKEI_Flag = 1 Then
                    ' Example: SDKEI 1200 with KOSU 4 gives SDKIN 300, not rounded here.
                    sngSDKIN = gudtURTZ(intline).mdecSDKEI / gudtURTZ(intline).mdecKOSU
                    intSDKIN_Flag = 1
                ElseIf intSDKINS_Flag = 1 Then

                    ' FncTAX_Comp with False is used throughout to derive a plain field from its S
                    ' counterpart, and with True to go the other way.
                    sngSDKIN = FncTAX_Comp(gudtURTZ(intline).mdecSDKINS, False, .mintBUMON, gudtURTZ(intline).mintTAXKUBN, gudtURTZ(intline).mintSDATE)
                    intSDKIN_Flag = 1

                Else

                    '部門の原価率からの逆算
                    If .mlngCD = 0 Then

                        ' With no item code (mlngCD 0), the cost is worked back from the line's
                        ' department: gobjBumon is reset to one entry keyed by gintIni会社 and the
                        ' line's BUMON before fnc部門_get fills it.
                        ReDim gobjBumon.mudtBUMON(0)

                        gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
                        gobjBumon.mudtBUMON(0).mintCD = gudtURTZ(intline).mintBUMON

                        blnRTN = gobjBumon.fnc部門_get()

                        decGenka_Rate = gobjBumon.mudtBUMON(0).mdecGENKARITU

                        gobjSyohn.sub商品_Clear_All()

                        ' The first supplied selling-side field is scaled by GENKARITU as a
                        ' percentage; totals are divided by KOSU first and S fields pass through
                        ' FncTAX_Comp. Example: UKIN 1000 with GENKARITU 60 gives 600. If none is
                        ' supplied, SDKIN stays 0.
                        If intUKIN_Flag = 1 Then
                            sngSDKIN = gudtURTZ(intline).mdecUKIN * decGenka_Rate / 100
                        ElseIf intUKINS_Flag = 1 Then

                            decUKIN = FncTAX_Comp(gudtURTZ(intline).mdecUKINS, False, gudtURTZ(intline).mintBUMON, gudtURTZ(intline).mintTAXKUBN, gudtURTZ(intline).mintSDATE)

                            sngSDKIN = decUKIN * decGenka_Rate / 100
                        ElseIf intURKIN_Flag = 1 Then
                            sngSDKIN = gudtURTZ(intline).mdecURKIN * decGenka_Rate / 100

                        ElseIf intURKINS_Flag = 1 Then

                            decURKIN = FncTAX_Comp(gudtURTZ(intline).mdecURKINS, False, gudtURTZ(intline).mintBUMON, gudtURTZ(intline).mintTAXKUBN, gudtURTZ(intline).mintSDATE)
                            sngSDKIN = decURKIN * decGenka_Rate / 100

                        ElseIf intUKEI_Flag = 1 Then
                            decUKIN_Zei = gudtURTZ(intline).mdecUKEI / gudtURTZ(intline).mdecKOSU
                            sngSDKIN = decUKIN_Zei * decGenka_Rate / 100

                        ElseIf intUKEIS_Flag = 1 Then
                            decUKEIS_Tax = gudtURTZ(intline).mdecUKEIS / gudtURTZ(intline).mdecKOSU
                            decUKEI_Zei = FncTAX_Comp(decUKEIS_Tax, False, gudtURTZ(intline).mintBUMON, gudtURTZ(intline).mintTAXKUBN, gudtURTZ(intline).mintSDATE)
                            sngSDKIN = decUKEI_Zei * decGenka_Rate / 100

                        ElseIf intURKEI_Flag = 1 Then
                            decURKEI_Zei = gudtURTZ(intline).mdecURKEI / gudtURTZ(intline).mdecKOSU
                            sngSDKIN = decURKEI_Zei * decGenka_Rate / 100

                        ElseIf intURKEIS_Flag = 1 Then
                            decURKEI_Tax = gudtURTZ(intline).mdecURKEIS / gudtURTZ(intline).mdecKOSU
                            decURKIN_Zei = FncTAX_Comp(decURKEI_Tax, False, gudtURTZ(intline).mintBUMON, gudtURTZ(intline).mintTAXKUBN, gudtURTZ(intline).mintSDATE)
                            sngSDKIN = decURKIN_Zei * decGenka_Rate / 100
                        End If

                        ' Only this rate-derived cost is rounded; an SDKIN taken from SDKEI or
                        ' SDKINS above is not.
                        sngSDKIN = fncRound(sngSDKIN, 0, 0)

                        .mdecSDKIN = sngSDKIN

                        decBUDUMI_P = gobjBumon.mudtBUMON(0).mdecBUDUMIP
                        decBUDUMI_KIN = gobjBumon.mudtBUMON(0).mdecBUDUMIKIN

                        ' This value stands only if the BUDUMI section below skips its department
                        ' lookup or that lookup returns False.
                        sngBUDUMI_PKIN = fncRound((sngSDKIN * (decBUDUMI_P / 100)), 0, 0)

                        intSDKIN_Flag = 1
                    Else
                        ' With an item code, the item's own SDKIN is the cost.
                        sngSDKIN = .mdecSDKIN
                    End If
                    intSDKIN_Flag = 1
                End If
            End If

            ' SDKEIS divided by KOSU is preferred; otherwise the SDKIN settled above is converted
            ' with FncTAX_Comp True.
            If intSDKINS_Flag = 0 Then

                '税込優先
                If intSDKEIS_Flag = 1 Then
                    ' Example: SDKEIS 1320 with KOSU 4 gives 330.
                    sngSDKINS = gudtURTZ(intline).mdecSDKEIS / gudtURTZ(intline).mdecKOSU
                    intSDKINS_Flag = 1
                ElseIf intSDKIN_Flag = 1 Then

                    sngSDKINS = FncTAX_Comp(sngSDKIN, True, gudtURTZ(intline).mintBUMON, gudtURTZ(intline).mintTAXKUBN, gudtURTZ(intline).mintSDATE)

                    intSDKINS_Flag = 1

                Else
                    '部門の原価率からの逆算
                    If .mlngCD = 0 Then

                        ReDim gobjBumon.mudtBUMON(0)

                        gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
                        gobjBumon.mudtBUMON(0).mintCD = gudtURTZ(intline).mintBUMON

                        blnRTN = gobjBumon.fnc部門_get()

                        .mdecSDKINS = fncGet税込額2(sngSDKIN, 0, .mintBUMON)

                        decBUDUMI_P = gobjBumon.mudtBUMON(0).mdecBUDUMIP
                        decBUDUMI_KIN = gobjBumon.mudtBUMON(0).mdecBUDUMIKIN

                        sngBUDUMI_PKIN = fncRound((sngSDKIN * (decBUDUMI_P / 100)), 0, 0)

                    Else
                        sngSDKINS = .mdecSDKINS
                    End If
                    intSDKINS_Flag = 1
                End If
            End If

            If intSDKEI_Flag = 0 Then
                ' The cost totals use fncRound with 2 as its second argument, while the unit
                ' amounts here use 0.
                gudtURTZ(intline).mdecSDKEI = fncRound(sngSDKIN * gudtURTZ(intline).mdecKOSU, 2, 0)
                intSDKEI_Flag = 1
            End If

            If intSDKEIS_Flag = 0 Then
                gudtURTZ(intline).mdecSDKEIS = fncRound(sngSDKINS * gudtURTZ(intline).mdecKOSU, 2, 0)
                intSDKEIS_Flag = 1
            End If


            ' With an item code, the BUDUMI unit values come from the item record and the totals
            ' are rounded with gintRound歩積_原価; both totals are replaced further down.
            If .mlngCD <> 0 Then
                decBUDUMI_P = .mdecBUDUMI_P
                sngBUDUMI_PKIN = .mdecBUDUMI_PKIN

                sngBUDUMI_PKEI = fncRound((sngBUDUMI_PKIN * gudtURTZ(intline).mdecKOSU), 0, gintRound歩積_原価)
                decBUDUMI_KIN = .mdecBUDUMI_KIN

                sngBUDUMI_KEI = fncRound(decBUDUMI_KIN * gudtURTZ(intline).mdecKOSU, 0, gintRound歩積_原価)

            End If


            '部門優先


            If .mlngCD = 0 Then
                ' Department values are fetched only when the item's mintBUDUMI_FLG is 0,
                ' otherwise the values from above stand; without an item code the line's BUMON
                ' keys the lookup and the cost just computed is the base. Example: SDKIN 600 with
                ' BUDUMIP 3 gives BUDUMI_PKIN 18.
                If .mintBUDUMI_FLG = 0 Then

                    ReDim gobjBumon.mudtBUMON(0)

                    gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
                    gobjBumon.mudtBUMON(0).mintCD = gudtURTZ(intline).mintBUMON
                    blnRTN = gobjBumon.fnc部門_get
                    If blnRTN = True Then
                        decBUDUMI_P = gobjBumon.mudtBUMON(0).mdecBUDUMIP
                        decBUDUMI_KIN = gobjBumon.mudtBUMON(0).mdecBUDUMIKIN

                        ''歩積額 = 通常出荷金額 * 部門の歩積率
                        sngBUDUMI_PKIN = fncRound((sngSDKIN * (decBUDUMI_P / 100)), 0, 0)

                    End If

                End If
            Else
                'URIMSの場合にはDB値
                If .mintBUDUMI_FLG = 0 Then

                    ' With an item code, the item's BUMON keys the lookup, and the item's stored
                    ' SDKIN rather than the local cost is the base for BUDUMI_PKIN.
                    ReDim gobjBumon.mudtBUMON(0)

                    gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
                    gobjBumon.mudtBUMON(0).mintCD = .mintBUMON
                    blnRTN = gobjBumon.fnc部門_get
                    If blnRTN = True Then
                        decBUDUMI_P = gobjBumon.mudtBUMON(0).mdecBUDUMIP
                        decBUDUMI_KIN = gobjBumon.mudtBUMON(0).mdecBUDUMIKIN

                        ''歩積額 = 通常出荷金額 * 部門の歩積率
                        sngBUDUMI_PKIN = fncRound((.mdecSDKIN * (decBUDUMI_P / 100)), 0, 0)

                    End If

                End If


            End If

            ' These two totals are recomputed for every line whatever mlngCD is, replacing the
            ' values worked out above from the item record.
            sngBUDUMI_PKEI = fncRound((sngBUDUMI_PKIN * gudtURTZ(intline).mdecKOSU), 0, 0)
            ' Example: BUDUMI_KIN 20 with KOSU 4 gives a total of 80.
            sngBUDUMI_KEI = fncRound(decBUDUMI_KIN * gudtURTZ(intline).mdecKOSU, 0, 0)


            ' These item prices are only fallbacks, used below when a sales unit price has neither
            ' its total nor its S counterpart supplied.
            sngUKIN = .mdecUKIN
            sngUKINS = .mdecUKINS

            sngURKIN = .mdecUKIN
            sngURKINS = .mdecUKINS


            ' Inner With: from here a leading dot means the line gudtURTZ(intline); the item
            ' record is no longer reached by dot.
            With gudtURTZ(intline)

                .mdecSDKIN = sngSDKIN
                .mdecSDKINS = sngSDKINS

                ' An unsupplied BUDUMI_P takes the department or item value found above, or 0 if
                ' none was found; its flag is then 1 in every case, so an unsupplied BUDUMI_PKIN
                ' is always recomputed from it.
                If intBUDUMI_P_Flag = 0 Then

                    .mdecBUDUMI_P = decBUDUMI_P

                    intBUDUMI_P_Flag = 1
                End If

                If intBUDUMI_PKIN_Flag = 0 Then
                    If intBUDUMI_P_Flag = 1 Then
                        ' Example: SDKIN 600 with BUDUMI_P 3 gives 18; the line's BUDUMI_P is
                        ' read, which may be the supplied value rather than the department one.
                        .mdecBUDUMI_PKIN = fncRound((sngSDKIN * gudtURTZ(intline).mdecBUDUMI_P / 100), 0, 0)
                        intBUDUMI_PKIN_Flag = 1
                    End If
                End If

                If intBUDUMI_PKEI_Flag = 0 Then
                    If intBUDUMI_PKIN_Flag = 1 Then
                        ' The line's BUDUMI_PKIN, supplied or just computed, times KOSU gives the
                        ' total.
                        .mdecBUDUMI_PKEI = fncRound((gudtURTZ(intline).mdecBUDUMI_PKIN * gudtURTZ(intline).mdecKOSU), 0, 0)
                        intBUDUMI_PKEI_Flag = 1
                    ElseIf intBUDUMI_PKIN_Flag = 0 Then
                        .mdecBUDUMI_PKEI = sngBUDUMI_PKEI
                        intBUDUMI_PKEI_Flag = 1
                    End If

                End If

                ' An unsupplied BUDUMI_KIN comes from the department or item value found above,
                ' and its total below is that value times KOSU, rounded.
                If intBUDUMI_KIN_Flag = 0 Then
                    .mdecBUDUMI_KIN = decBUDUMI_KIN
                    intBUDUMI_KIN_Flag = 1
                End If

                If intBUDUMI_KEI_Flag = 0 Then
                    If intBUDUMI_KIN_Flag = 1 Then
                        .mdecBUDUMI_KEI = fncRound(gudtURTZ(intline).mdecBUDUMI_KIN * gudtURTZ(intline).mdecKOSU, 0, 0)
                        intBUDUMI_KEI_Flag = 1
                    Else
                        .mdecBUDUMI_KEI = sngBUDUMI_PKEI
                        intBUDUMI_KEI_Flag = 1
                    End If

                End If


                ' DKIN fallback order is DKEI divided by KOSU, then DKINS through FncTAX_Comp,
                ' then the sum of the cost and BUDUMI amounts.
                If intDKIN_Flag = 0 Then
                    If intDKEI_Flag = 1 Then
                        .mdecDKIN = .mdecDKEI / .mdecKOSU
                        intDKIN_Flag = 1

                    ElseIf intDKINS_Flag = 1 Then
                        .mdecDKIN = FncTAX_Comp(.mdecDKINS, False, .mintBUMON, .mintTAXKUBN, .mintSDATE)
                        intDKIN_Flag = 1
                    Else
                        If intSDKIN_Flag = 1 Then

                            '割返金額
                            '通常金額、歩積額、付加歩積額の合計額
                            If sngSDKIN = 0 Then
                                .mdecDKIN = Decimal.Zero
                            Else
                                ' This uses the line values written above, so the BUDUMI section
                                ' must stay ahead of it. Example: SDKIN 600, BUDUMI_KIN 20 and
                                ' BUDUMI_PKIN 18 give 638. A zero local cost forces DKIN to 0
                                ' instead.
                                .mdecDKIN = .mdecSDKIN + .mdecBUDUMI_KIN + .mdecBUDUMI_PKIN
                            End If
                            intDKIN_Flag = 1
                        Else
                            If sngSDKIN = 0 Then
                                .mdecDKIN = Decimal.Zero
                            Else
                                '☆伝票頭取込工賃で抑止
                                .mdecDKIN = decDKIN
                            End If
                            intDKIN_Flag = 1
                        End If
                    End If

                End If
                ' DKINS prefers DKEIS divided by KOSU, else converts the DKIN just settled with
                ' FncTAX_Comp True.
                If intDKINS_Flag = 0 Then
                    If intDKEIS_Flag = 1 Then
                        .mdecDKINS = .mdecDKEIS / .mdecKOSU
                        intDKINS_Flag = 1
                    ElseIf intDKIN_Flag = 1 Then
                        '割返金額(通貨)
                        .mdecDKINS = FncTAX_Comp(.mdecDKIN, True, .mintBUMON, .mintTAXKUBN, .mintSDATE)
                        intDKINS_Flag = 1

                    Else
                        If intSDKIN_Flag = 1 Then
                            If sngSDKIN = 0 Then
                                .mdecDKINS = Decimal.Zero
                            Else
                                .mdecDKINS = FncTAX_Comp(.mdecDKIN, True, .mintBUMON, .mintTAXKUBN, .mintSDATE)
                            End If
                        Else
                            If sngSDKIN = 0 Then
                                .mdecDKINS = Decimal.Zero
                            Else
                                ''☆伝票頭取込工賃で抑止
                                .mdecDKINS = decDKINS
                            End If

                        End If
                    End If
                End If


                ' Unlike the cost totals SDKEI and SDKEIS, this total is not rounded.
                If intDKEI_Flag = 0 Then
                    .mdecDKEI = .mdecDKIN * .mdecKOSU
                End If

                If intDKEIS_Flag = 0 Then
                    .mdecDKEIS = .mdecDKINS * .mdecKOSU
                End If


                ' When URKEIS is supplied, URKEI is derived from it if missing, and UKEIS becomes
                ' URKEIS plus NEBKS. Example: URKEIS 1100 with NEBKS 100 gives UKEIS 1200.
                If intURKEIS_Flag = 1 Then
                    If intURKEI_Flag = 0 Then
                        .mdecURKEI = FncTAX_Comp(.mdecURKEIS, False, .mintBUMON, .mintTAXKUBN, .mintSDATE)
                        intURKEI_Flag = 1
                    End If


                    If intUKEIS_Flag = 0 Then
                        .mdecUKEIS = .mdecURKEIS + .mdecNEBKS
                        intUKEIS_Flag = 1
                    End If

                End If

                ' This runs after the block above, so a URKEI derived there also triggers it,
                ' giving UKEI as URKEI plus NEBK when UKEI was not supplied.
                If intURKEI_Flag = 1 Then
                    If intURKEIS_Flag = 0 Then
                        .mdecURKEIS = FncTAX_Comp(.mdecURKEI, True, .mintBUMON, .mintTAXKUBN, .mintSDATE)
                        intURKEIS_Flag = 1
                    End If

                    If intUKEI_Flag = 0 Then
                        .mdecUKEI = .mdecURKEI + .mdecNEBK
                        intUKEI_Flag = 1
                    End If

                End If


                ' Each sales unit price prefers its total divided by KOSU, then its S counterpart
                ' through FncTAX_Comp, then the item's price; the item fallback leaves the flag at
                ' 0, so the totals below are still recomputed from it.
                If intUKIN_Flag = 0 Then
                    If intUKEI_Flag = 1 Then
                        .mdecUKIN = .mdecUKEI / .mdecKOSU
                        intUKIN_Flag = 1
                    ElseIf intUKINS_Flag = 1 Then
                        .mdecUKIN = FncTAX_Comp(.mdecUKINS, False, .mintBUMON, .mintTAXKUBN, .mintSDATE)
                        intUKIN_Flag = 1
                    Else
                        .mdecUKIN = sngUKIN
                    End If
                End If


                ' UKINS is settled after UKIN so it can convert a UKIN that was only just derived.
                If intUKINS_Flag = 0 Then
                    If intUKEIS_Flag = 1 Then
                        .mdecUKINS = .mdecUKEIS / .mdecKOSU
                        intUKINS_Flag = 1
                    ElseIf intUKIN_Flag = 1 Then
                        .mdecUKINS = FncTAX_Comp(.mdecUKIN, True, .mintBUMON, .mintTAXKUBN, .mintSDATE)
                        intUKINS_Flag = 1
                    Else
                        .mdecUKINS = sngUKINS
                    End If
                End If

                If intURKIN_Flag = 0 Then
                    If intURKEI_Flag = 1 Then
                        .mdecURKIN = .mdecURKEI / .mdecKOSU
                        intURKIN_Flag = 1
                    ElseIf intURKINS_Flag = 1 Then
                        .mdecURKIN = FncTAX_Comp(.mdecURKINS, False, .mintBUMON, .mintTAXKUBN, .mintSDATE)
                        intURKIN_Flag = 1
                    Else
                        .mdecURKIN = sngURKIN
                    End If
                End If

                If intURKINS_Flag = 0 Then
                    If intURKEIS_Flag = 1 Then
                        .mdecURKINS = .mdecURKEIS / .mdecKOSU
                        intURKINS_Flag = 1
                    ElseIf intURKIN_Flag = 1 Then
                        .mdecURKINS = FncTAX_Comp(.mdecURKIN, True, .mintBUMON, .mintTAXKUBN, .mintSDATE)
                        intURKINS_Flag = 1
                    Else
                        .mdecURKINS = sngURKINS
                    End If
                End If


                If intURKEI_Flag = 0 Then
                    If intURKEIS_Flag = 1 Then
                        .mdecURKIN = FncTAX_Comp(.mdecURKINS, False, .mintBUMON, .mintTAXKUBN, .mintSDATE)
                    End If
                End If

                If intURKEIS_Flag = 0 Then
                    If intURKEI_Flag = 1 Then
                        .mdecURKINS = FncTAX_Comp(.mdecURKIN, True, .mintBUMON, .mintTAXKUBN, .mintSDATE)
                    End If
                End If


                ' Totals still unset become unit price times KOSU without rounding; for example
                ' UKIN 250 with KOSU 4 gives 1000.
                If intUKEI_Flag = 0 Then
                    .mdecUKEI = .mdecUKIN * .mdecKOSU
                End If


                If intUKEIS_Flag = 0 Then
                    .mdecUKEIS = .mdecUKINS * .mdecKOSU
                End If

                If intURKEI_Flag = 0 Then
                    .mdecURKEI = .mdecURKIN * .mdecKOSU
                End If

                If intURKEIS_Flag = 0 Then
                    .mdecURKEIS = .mdecURKINS * .mdecKOSU
                End If

            End With


        End With
    End Sub


    ''' <summary>
    ''' Chooses where the screen definition XML lives, deserialises it into mXml画面定義 and then calls
    ''' subXml_to_項目Data; when no file exists, subXML_NoFile runs before the same call.
    ''' </summary>
    Private Sub subXml_画面定義_Read()

        '********************************************************************
        '機能　：ＸＭＬ形式の画面定義ファイルの“項目定義”を読み込む( H0591MHA )
        '
        '********************************************************************

        Dim r As StreamReader
        Dim Ex As Exception

        With gobjCommDB
            ' With gintSYS_TYPE 1 the copy under mstrSYSTEM_DIR is preferred and gstrAPL_PATH is
            ' the fallback; any other type uses gstrAPL_PATH only.
            If .gintSYS_TYPE = 1 Then
                mstrXml画面定義_File = .mstrSYSTEM_DIR & mstr画面定義_File
                If File.Exists(mstrXml画面定義_File) = False Then
                    mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
                End If
            Else
                mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
            End If
        End With

        'ファイル指定
        If File.Exists(mstrXml画面定義_File) = True Then
            '読込ストリーム作成
            r = New StreamReader(mstrXml画面定義_File, Shift_JIS)

            ' subXml_to_項目Data runs inside the Try, so a failure there also leads to the message
            ' and the form closing.
            Try
                'Serializable の定義に沿ってデータを読み込む
                mXml画面定義 = CType(serializer.Deserialize(r), XmlData)
                'ファイルを閉じる
                r.Close()

                Call subXml_to_項目Data()

            Catch Ex
                ' A second Close on a StreamReader already closed in the Try has no effect, so the
                ' reader is released whichever step failed.
                With gobjCommDB
                    ' The message is shown only if FncGET_MSG(90, 90) returns True; the form
                    ' closes either way.
                    If .FncGET_MSG(90, 90) = True Then
                        Call MsgBox(.mstrMsg_1)
                    End If
                End With
                'ファイルを閉じる
                r.Close()
                Me.Close()

            End Try
        Else
            ' With no file, subXML_NoFile runs first and subXml_to_項目Data is still called, outside
            ' any Try.
            Call subXML_NoFile()

            Call subXml_to_項目Data()

        End If

    End Sub


End Class
