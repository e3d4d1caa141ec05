' Holds program-wide currency lookup tables and a small mutable Double wrapper. Two parallel
' arrays are filled by separate initializer subs: one gets display labels with the code in
' parentheses, the other gets the bare three-letter code at the same index. An index found in one
' array therefore picks the matching entry in the other. Both subs must run before the arrays are
' read, because unfilled slots are Nothing. They write different arrays and can run in either
' order.
Imports C1.Win.C1FlexGrid

''' <summary>
''' Module members are shared program-wide without qualification, so every field here is a single
''' global instance.
''' </summary>
Module Currmodule
    ''' <summary>
    ''' Public mutable flag that nothing in this module reads or writes, so its meaning is set
    ''' entirely by other code.
    ''' </summary>
    Public flagmyex As Boolean
    ''' <summary>
    ''' Kept as a String rather than a date type, so whatever writes it decides the format.
    ''' </summary>
    Public updt_time As String
    ''' <summary>
    ''' A VB upper bound of 133 gives 134 slots, 0 through 133. INICurrency fills only 0 through
    ''' 132, so the last slot stays Nothing and a loop to UBound must allow for it.
    ''' </summary>
    Public CURRARRAY(133) As String
    ''' <summary>
    ''' Same 134-slot size as CURRARRAY and indexed in step with it; slot 133 is likewise left
    ''' Nothing by INICURR.
    ''' </summary>
    Public CURRARR(133) As String
    ''' <summary>
    ''' Members are numbered from zero explicitly, so their integer values line up with zero-based
    ''' indexes.
    ''' </summary>
    Enum frm_Factor
        combo1 = 0
        combo2 = 1
        combo3 = 2
    End Enum
    ''' <summary>
    ''' Overwrites label slots 0 through 132 on every call, so calling it again simply resets them
    ''' to these values.
    ''' </summary>
    Public Sub INICurrency()
        ' Labels are ordered by display name, not by code; for example, British Pound sits at 15
        ' between Brazilian Real and Brunei Dollar, and CURRARR follows this same order.
        CURRARRAY(0) = "Albanian Lek (ALL)"
        CURRARRAY(1) = "Algerian Dinar(DZD)"
        CURRARRAY(2) = "Argentine Peso(ARS)"
        CURRARRAY(3) = "Aruba Florin(AWG)"
        CURRARRAY(4) = "Australian Dollar(AUD)"

        CURRARRAY(5) = "Bahamian Dollar(BSD)"
        ' Several labels end with a trailing space, and only the Albanian entry has a space before
        ' its parenthesis. String comparisons against these labels must therefore match them
        ' exactly or trim first.
        CURRARRAY(6) = "Bahraini Dinar(BHD) "
        CURRARRAY(7) = "Bangladesh Taka(BDT) "
        CURRARRAY(8) = "Barbados Dollar(BBD) "
        CURRARRAY(9) = "Belarus Ruble(BYR)"

        CURRARRAY(10) = "Belize Dollar(BZD)"
        CURRARRAY(11) = "Bermuda Dollar(BMD)"
        CURRARRAY(12) = "Bhutan Ngultrum(BTN) "
        CURRARRAY(13) = "Bolivian Boliviano(BOB)"
        CURRARRAY(14) = "Brazilian Real(BRL)"

        CURRARRAY(15) = "British Pound(GBP)"
        CURRARRAY(16) = "Brunei Dollar(BND)"
        CURRARRAY(17) = "Bulgarian Lev(BGN)"
        CURRARRAY(18) = "Burundi Franc(BIF)"
        CURRARRAY(19) = "Canadian Dollar(CAD)"

        CURRARRAY(20) = "Cayman Islands Dollar(KYD) "
        CURRARRAY(21) = "CFA Franc(XOF) "
        CURRARRAY(22) = "CFA Franc(XAF) "
        CURRARRAY(23) = "Chilean Peso(CLP) "
        CURRARRAY(24) = "Chinese Yuan(CNY) "

        CURRARRAY(25) = "Colombian Peso(COP) "
        CURRARRAY(26) = "Comoros Franc(KMF) "
        CURRARRAY(27) = "Costa Rica Colon(CRC) "
        CURRARRAY(28) = "Croatian Kuna(HRK)"
        CURRARRAY(29) = "Cuban Peso(CUP) "

        CURRARRAY(30) = "Cyprus Pound(CYP) "
        CURRARRAY(31) = "Czech Koruna(CZK) "
        CURRARRAY(32) = "Danish Krone(DKK) "
        CURRARRAY(33) = "Dominican Peso(DOP)"
        CURRARRAY(34) = "East Caribbean Dollar(XCD) "

        CURRARRAY(35) = "Ecuador Sucre(ECS)"
        CURRARRAY(36) = "Egyptian Pound(EGP) "
        CURRARRAY(37) = "El Salvador Colon(SVC)"
        CURRARRAY(38) = "Estonian Kroon(EEK) "
        CURRARRAY(39) = "Ethiopian Birr(ETB) "

        CURRARRAY(40) = "Euro(EUR) "
        CURRARRAY(41) = "Gambian Dalasi(GMD)"
        CURRARRAY(42) = "Ghanian Cedi(GHC) "
        ' Metal ounces (gold here, palladium at 90, platinum at 96, silver at 105) sit in the same
        ' list as national currencies and are indexed the same way.
        CURRARRAY(43) = "Gold ounce(XAU) "
        CURRARRAY(44) = "Guatemala Quetzal(GTQ)"

        CURRARRAY(45) = "Guinea Franc(GNF) "
        CURRARRAY(46) = "Haiti Gourde(HTG) "
        CURRARRAY(47) = "Honduras Lempira(HNL) "
        CURRARRAY(48) = "Hong Kong Dollar(HKD)"
        CURRARRAY(49) = "Hungarian Forint(HUF) "

        CURRARRAY(50) = "Iceland Krona(ISK) "
        CURRARRAY(51) = "Indian Rupee(INR) "
        CURRARRAY(52) = "Indonesian Rupiah(IDR) "
        CURRARRAY(53) = "Iran Rial(IRR) "
        CURRARRAY(54) = "Israeli Shekel(ILS)"

        CURRARRAY(55) = "Jamaican Dollar(JMD)"
        CURRARRAY(56) = "Japanese Yen(JPY) "
        CURRARRAY(57) = "Jordanian Dinar(JOD) "
        CURRARRAY(58) = "Kazakhstan Tenge(KZT) "
        CURRARRAY(59) = "Kenyan Shilling(KES) "

        CURRARRAY(60) = "Korean Won(KRW) "
        CURRARRAY(61) = "Kuwaiti Dinar(KWD) "
        CURRARRAY(62) = "Latvian Lat(LVL) "
        CURRARRAY(63) = "Lebanese Pound(LBP) "
        CURRARRAY(64) = "Lesotho Loti(LSL) "

        CURRARRAY(65) = "Lithuanian Lita(LTL) "
        CURRARRAY(66) = "Macau Pataca(MOP) "
        CURRARRAY(67) = "Macedonian Denar(MKD) "
        CURRARRAY(68) = "Malagasy Franc(MGF) "
        CURRARRAY(69) = "Malawi Kwacha(MWK) "

        CURRARRAY(70) = "Malaysian Ringgit(MYR) "
        CURRARRAY(71) = "Maldives Rufiyaa(MVR) "
        CURRARRAY(72) = "Maltese Lira(MTL) "
        CURRARRAY(73) = "Mauritania Ougulya(MRO) "
        CURRARRAY(74) = "Mauritius Rupee(MUR) "

        CURRARRAY(75) = "Mexican Peso(MXN) "
        CURRARRAY(76) = "Moldovan Leu(MDL) "
        CURRARRAY(77) = "Mongolian Tugrik(MNT) "
        CURRARRAY(78) = "Moroccan Dirham(MAD) "
        CURRARRAY(79) = "Mozambique Metical(MZM) "

        CURRARRAY(80) = "Namibian Dollar(NAD) "
        CURRARRAY(81) = "Nepalese Rupee(NPR) "
        CURRARRAY(82) = "Neth Antilles Guilder(ANG)"
        CURRARRAY(83) = "New Zealand Dollar(NZD) "
        CURRARRAY(84) = "Nicaragua Cordoba(NIO)"

        CURRARRAY(85) = "Nigerian Naira(NGN) "
        CURRARRAY(86) = "Norwegian Krone(NOK) "
        CURRARRAY(87) = "Omani Rial(OMR) "
        CURRARRAY(88) = "Pacific Franc(XPF) "
        CURRARRAY(89) = "Pakistani Rupee(PKR) "

        CURRARRAY(90) = "Palladium Ounce(XPD) "
        CURRARRAY(91) = "Panama Balboa(PAB) "
        CURRARRAY(92) = "Papua New Guinea Kina(PGK)"
        CURRARRAY(93) = "Paraguayan Guarani(PYG) "
        CURRARRAY(94) = "Peruvian Nuevo Sol(PEN) "

        CURRARRAY(95) = "Philippine Peso(PHP) "
        CURRARRAY(96) = "Platinum Ounce(XPT) "
        CURRARRAY(97) = "Polish Zloty(PLN)"
        CURRARRAY(98) = "Qatar Rial(QAR) "
        CURRARRAY(99) = "Russian Rouble(RUB) "

        CURRARRAY(100) = "Rwanda Franc(RWF)"
        CURRARRAY(101) = "Samoa Tala(WST) "
        CURRARRAY(102) = "Saudi Arabian Riyal(SAR) "
        CURRARRAY(103) = "Seychelles Rupee(SCR) "
        CURRARRAY(104) = "Sierra Leone Leone(SLL)"

        CURRARRAY(105) = "Silver Ounce(XAG) "
        CURRARRAY(106) = "Singapore Dollar(SGD) "
        CURRARRAY(107) = "Slovak Koruna(SKK)"
        CURRARRAY(108) = "Slovenian Tolar(SIT) "
        CURRARRAY(109) = "South African Rand(ZAR) "

        CURRARRAY(110) = "Sri Lanka Rupee(LKR)"
        CURRARRAY(111) = "Sudanese Dinar(SDD) "
        CURRARRAY(112) = "Surinam Guilder(SRG) "
        CURRARRAY(113) = "Swaziland Lilageni(SZL)"
        CURRARRAY(114) = "Swedish Krona(SEK)"

        CURRARRAY(115) = "Swiss Franc(CHF)"
        CURRARRAY(116) = "Taiwan Dollar(TWD) "
        CURRARRAY(117) = "Tanzanian Shilling(TZS)"
        CURRARRAY(118) = "Thai Baht(THB)"
        CURRARRAY(119) = "Tonga Pa-anga(TOP)"

        CURRARRAY(120) = "Trinidad and Tobago Dollar(TTD) "
        CURRARRAY(121) = "Tunisian Dinar(TND)"
        ' Worked pairing: index 122 holds "U.S. Dollar(USD) " here and "USD" in CURRARR(122), so
        ' the text inside each label's parentheses is the entry at the same index in the other
        ' array.
        CURRARRAY(122) = "U.S. Dollar(USD) "
        CURRARRAY(123) = "UAE Dirham(AED) "
        CURRARRAY(124) = "Ugandan Shilling(UGX) "

        CURRARRAY(125) = "Ukraine Hryvnia(UAH) "
        CURRARRAY(126) = "Uruguayan New Peso(UYU)"
        CURRARRAY(127) = "Vanuatu Vatu(VUV) "
        CURRARRAY(128) = "Venezuelan Bolivar(VEB)"
        CURRARRAY(129) = "Vietnam Dong(VND)"

        CURRARRAY(130) = "Yemen Riyal(YER)"
        CURRARRAY(131) = "Zambian Kwacha(ZMK) "
        CURRARRAY(132) = "Zimbabwe Dollar(ZWD)"
    End Sub
    ''' <summary>
    ''' Fills the bare-code array at the same indexes INICurrency uses. If a label is inserted or
    ''' moved there, its code must move to the same index here or every later pairing shifts by one.
    ''' </summary>
    Public Sub INICURR()
        ' Matches "Albanian Lek (ALL)" at index 0; like every slot here it overwrites any earlier
        ' value on each call.
        CURRARR(0) = "ALL"
        CURRARR(1) = "DZD"
        CURRARR(2) = "ARS"
        CURRARR(3) = "AWG"
        CURRARR(4) = "AUD"
        CURRARR(5) = "BSD"
        CURRARR(6) = "BHD"
        CURRARR(7) = "BDT"
        CURRARR(8) = "BBD"
        CURRARR(9) = "BYR"
        CURRARR(10) = "BZD"
        CURRARR(11) = "BMD"
        CURRARR(12) = "BTN"
        CURRARR(13) = "BOB"
        CURRARR(14) = "BRL"
        CURRARR(15) = "GBP"
        CURRARR(16) = "BND"
        CURRARR(17) = "BGN"
        CURRARR(18) = "BIF"
        CURRARR(19) = "CAD"
        CURRARR(20) = "KYD"
        CURRARR(21) = "XOF"
        CURRARR(22) = "XAF"
        CURRARR(23) = "CLP"
        CURRARR(24) = "CNY"
        CURRARR(25) = "COP"
        CURRARR(26) = "KMF"
        CURRARR(27) = "CRC"
        CURRARR(28) = "HRK"
        CURRARR(29) = "CUP"
        CURRARR(30) = "CYP"
        CURRARR(31) = "CZK"
        CURRARR(32) = "DKK"
        CURRARR(33) = "DOP"
        CURRARR(34) = "XCD"
        CURRARR(35) = "ECS"
        CURRARR(36) = "EGP"
        CURRARR(37) = "SVC"
        CURRARR(38) = "EEK"
        CURRARR(39) = "ETB"
        CURRARR(40) = "EUR"
        CURRARR(41) = "GMD"
        CURRARR(42) = "GHC"
        CURRARR(43) = "XAU"
        CURRARR(44) = "GTQ"
        CURRARR(45) = "GNF"
        CURRARR(46) = "HTG"
        CURRARR(47) = "HNL"
        CURRARR(48) = "HKD"
        CURRARR(49) = "HUF"
        CURRARR(50) = "ISK"
        CURRARR(51) = "INR"
        CURRARR(52) = "IDR"
        CURRARR(53) = "IRR"
        CURRARR(54) = "ILS"
        CURRARR(55) = "JMD"
        CURRARR(56) = "JPY"
        CURRARR(57) = "JOD"
        CURRARR(58) = "KZT"
        CURRARR(59) = "KES"
        CURRARR(60) = "KRW"
        CURRARR(61) = "KWD"
        CURRARR(62) = "LVL"
        CURRARR(63) = "LBP"
        CURRARR(64) = "LSL"
        CURRARR(65) = "LTL"
        CURRARR(66) = "MOP"
        CURRARR(67) = "MKD"
        CURRARR(68) = "MGF"
        CURRARR(69) = "MWK"
        CURRARR(70) = "MYR"
        CURRARR(71) = "MVR"
        CURRARR(72) = "MTL"
        CURRARR(73) = "MRO"
        CURRARR(74) = "MUR"
        CURRARR(75) = "MXN"
        CURRARR(76) = "MDL"
        CURRARR(77) = "MNT"
        CURRARR(78) = "MAD"
        CURRARR(79) = "MZM"
        CURRARR(80) = "NAD"
        CURRARR(81) = "NPR"
        CURRARR(82) = "ANG"
        CURRARR(83) = "NZD"
        CURRARR(84) = "NIO"
        CURRARR(85) = "NGN"
        CURRARR(86) = "NOK"
        CURRARR(87) = "OMR"
        CURRARR(88) = "XPF"
        CURRARR(89) = "PKR"
        CURRARR(90) = "XPD"
        CURRARR(91) = "PAB"
        CURRARR(92) = "PGK"
        CURRARR(93) = "PYG"
        CURRARR(94) = "PEN"
        CURRARR(95) = "PHP"
        CURRARR(96) = "XPT"
        CURRARR(97) = "PLN"
        CURRARR(98) = "QAR"
        CURRARR(99) = "RUB"
        CURRARR(100) = "RWF"
        CURRARR(101) = "WST"
        CURRARR(102) = "SAR"
        CURRARR(103) = "SCR"
        CURRARR(104) = "SLL"
        CURRARR(105) = "XAG"
        CURRARR(106) = "SGD"
        CURRARR(107) = "SKK"
        CURRARR(108) = "SIT"
        CURRARR(109) = "ZAR"
        CURRARR(110) = "LKR"
        CURRARR(111) = "SDD"
        CURRARR(112) = "SRG"
        CURRARR(113) = "SZL"
        CURRARR(114) = "SEK"
        CURRARR(115) = "CHF"
        CURRARR(116) = "TWD"
        CURRARR(117) = "TZS"
        CURRARR(118) = "THB"
        CURRARR(119) = "TOP"
        CURRARR(120) = "TTD"
        CURRARR(121) = "TND"
        CURRARR(122) = "USD"
        CURRARR(123) = "AED"
        CURRARR(124) = "UGX"
        CURRARR(125) = "UAH"
        CURRARR(126) = "UYU"
        CURRARR(127) = "VUV"
        CURRARR(128) = "VEB"
        CURRARR(129) = "VND"
        CURRARR(130) = "YER"
        CURRARR(131) = "ZMK"
        ' The last filled slot is 132, matching CURRARRAY(132); slot 133 of both arrays is never
        ' assigned.
        CURRARR(132) = "ZWD"
    End Sub
End Module

''' <summary>
''' Reference type holding one Double, so passing an instance lets several callers see and change
''' the same number.
''' </summary>
Friend Class wDouble
    ''' <summary>
    ''' Public field with no property wrapper, read and written directly by callers.
    ''' </summary>
    Public value As Double

    ''' <summary>
    ''' The parameter named value hides the field of the same name, so value.value is the first
    ''' argument's field, never Me's. The method sums its two arguments no matter which instance it
    ''' is called on. With no As clause, its return type is Object.
    ''' </summary>
    Function add(ByRef value As wDouble, ByRef othervalue As wDouble)
        ' Mutates the first argument in place: with value.value 2.5 and othervalue.value 1.5, the
        ' first object ends up holding 4.0 and the second still holds 1.5. Passing Nothing for
        ' either argument throws NullReferenceException here.
        value.value = value.value + othervalue.value
        ' Returns the same object that was passed in, not a copy, so the caller's original
        ' reference and the result point to one instance.
        Return value
    End Function

End Class
