' Stand-in for the project's hidden string table (see README): one member for each name the
' files in the build call, each returning String.Empty. The owner drops in the real table.
Namespace App.Strings
    Friend Module StringTable
        Function DecodeDefaultSource() As String
            Return String.Empty
        End Function
        Function DecodeSlice11246Len86() As String
            Return String.Empty
        End Function
        Function DecodeSlice14604Len104() As String
            Return String.Empty
        End Function
        Function DecodeSlice15238Len176() As String
            Return String.Empty
        End Function
        Function DecodeSlice1736Len12() As String
            Return String.Empty
        End Function
        Function DecodeSlice19854Len520() As String
            Return String.Empty
        End Function
        Function DecodeSlice2144Len16() As String
            Return String.Empty
        End Function
        Function DecodeSlice24574Len22() As String
            Return String.Empty
        End Function
        Function DecodeSlice28372Len16() As String
            Return String.Empty
        End Function
        Function DecodeSlice3474Len24() As String
            Return String.Empty
        End Function
        Function DecodeSlice39548Len80() As String
            Return String.Empty
        End Function
        Function DecodeSlice40362Len62() As String
            Return String.Empty
        End Function
        Function DecodeSlice40790Len22() As String
            Return String.Empty
        End Function
        Function DecodeSlice4286Len22() As String
            Return String.Empty
        End Function
        Function DecodeSlice44868Len74() As String
            Return String.Empty
        End Function
        Function DecodeSlice46924Len24() As String
            Return String.Empty
        End Function
        Function DecodeSlice47906Len1618() As String
            Return String.Empty
        End Function
        Function DecodeSlice50054Len58() As String
            Return String.Empty
        End Function
        Function DecodeSlice50616Len96() As String
            Return String.Empty
        End Function
        Function DecodeSlice50972Len8() As String
            Return String.Empty
        End Function
        Function DecodeSlice51162Len6() As String
            Return String.Empty
        End Function
        Function DecodeSlice54194Len46() As String
            Return String.Empty
        End Function
        Function DecodeSlice55232Len72() As String
            Return String.Empty
        End Function
        Function DecodeSlice55860Len552() As String
            Return String.Empty
        End Function
        Function DecodeSlice56760Len22() As String
            Return String.Empty
        End Function
        Function DecodeSlice57728Len22() As String
            Return String.Empty
        End Function
        Function DecodeSlice58214Len22() As String
            Return String.Empty
        End Function
        Function DecodeSlice58452Len22() As String
            Return String.Empty
        End Function
        Function DecodeSlice58710Len22() As String
            Return String.Empty
        End Function
        Function DecodeSlice59188Len22() As String
            Return String.Empty
        End Function
        Function DecodeSlice6390Len26() As String
            Return String.Empty
        End Function
        Function DecodeSlice6488Len1542() As String
            Return String.Empty
        End Function
        Function DecodeSlice6546Len14() As String
            Return String.Empty
        End Function
        Function DecodeSlice6790Len16() As String
            Return String.Empty
        End Function
        Function DecodeSlice7024Len10() As String
            Return String.Empty
        End Function
        Function DecodeSlice7060Len18() As String
            Return String.Empty
        End Function
        Function DecodeSlice7296Len12() As String
            Return String.Empty
        End Function
        Function DecodeSlice7334Len18() As String
            Return String.Empty
        End Function
        Function DecodeSlice7382Len22() As String
            Return String.Empty
        End Function
        Function DecodeSlice7422Len10() As String
            Return String.Empty
        End Function
        Function DecodeSlice7460Len20() As String
            Return String.Empty
        End Function
        Function DecodeSlice7512Len16() As String
            Return String.Empty
        End Function
        Function DecodeSlice7560Len14() As String
            Return String.Empty
        End Function
        Function DecodeSlice7602Len10() As String
            Return String.Empty
        End Function
        Function DecodeSlice7686Len24() As String
            Return String.Empty
        End Function
        Function DecodeSlice7738Len10() As String
            Return String.Empty
        End Function
        Function DecodeSlice7768Len12() As String
            Return String.Empty
        End Function
        Function DecodeSlice7812Len24() As String
            Return String.Empty
        End Function
        Function DecodeSlice7864Len20() As String
            Return String.Empty
        End Function
        Function DecodeSlice7916Len16() As String
            Return String.Empty
        End Function
        Function DecodeSlice7958Len22() As String
            Return String.Empty
        End Function
        Function DecodeSlice8014Len16() As String
            Return String.Empty
        End Function
        Function DecodeSlice8030Len208() As String
            Return String.Empty
        End Function
        Function DecodeSlice8030Len220() As String
            Return String.Empty
        End Function
        Function DecodeStringAt10296Len52() As String
            Return String.Empty
        End Function
        Function DecodeStringAt1034Len10() As String
            Return String.Empty
        End Function
        Function DecodeStringAt1048Len10() As String
            Return String.Empty
        End Function
        Function DecodeStringAt10746Len32() As String
            Return String.Empty
        End Function
        Function DecodeStringAt10778Len52() As String
            Return String.Empty
        End Function
        Function DecodeStringAt11090Len32() As String
            Return String.Empty
        End Function
        Function DecodeStringAt11332Len32() As String
            Return String.Empty
        End Function
        Function DecodeStringAt1146Len22() As String
            Return String.Empty
        End Function
        Function DecodeStringAt1168Len10() As String
            Return String.Empty
        End Function
        Function DecodeStringAt1178Len558() As String
            Return String.Empty
        End Function
        Function DecodeStringAt1202Len22() As String
            Return String.Empty
        End Function
        Function DecodeStringAt12084Len32() As String
            Return String.Empty
        End Function
        Function DecodeStringAt12106Len2() As String
            Return String.Empty
        End Function
        Function DecodeStringAt12290Len10() As String
            Return String.Empty
        End Function
        Function DecodeStringAt12300Len32() As String
            Return String.Empty
        End Function
        Function DecodeStringAt12328Len4() As String
            Return String.Empty
        End Function
        Function DecodeStringAt12332Len16() As String
            Return String.Empty
        End Function
        Function DecodeStringAt12494Len294() As String
            Return String.Empty
        End Function
        Function DecodeStringAt1252Len16() As String
            Return String.Empty
        End Function
        Function DecodeStringAt13314Len32() As String
            Return String.Empty
        End Function
        Function DecodeStringAt13316Len30() As String
            Return String.Empty
        End Function
        Function DecodeStringAt14272Len26() As String
            Return String.Empty
        End Function
        Function DecodeStringAt14298Len24() As String
            Return String.Empty
        End Function
        Function DecodeStringAt14386Len28() As String
            Return String.Empty
        End Function
        Function DecodeStringAt14414Len86() As String
            Return String.Empty
        End Function
        Function DecodeStringAt1516Len10() As String
            Return String.Empty
        End Function
        Function DecodeStringAt1530Len16() As String
            Return String.Empty
        End Function
        Function DecodeStringAt15472Len24() As String
            Return String.Empty
        End Function
        Function DecodeStringAt15672Len32() As String
            Return String.Empty
        End Function
        Function DecodeStringAt1598Len16() As String
            Return String.Empty
        End Function
        Function DecodeStringAt15992Len58() As String
            Return String.Empty
        End Function
        Function DecodeStringAt1642Len18() As String
            Return String.Empty
        End Function
        Function DecodeStringAt16598Len8() As String
            Return String.Empty
        End Function
        Function DecodeStringAt17008Len24() As String
            Return String.Empty
        End Function
        Function DecodeStringAt1748Len2() As String
            Return String.Empty
        End Function
        Function DecodeStringAt18808Len24() As String
            Return String.Empty
        End Function
        Function DecodeStringAt2040Len14() As String
            Return String.Empty
        End Function
        Function DecodeStringAt20536Len66() As String
            Return String.Empty
        End Function
        Function DecodeStringAt20602Len124() As String
            Return String.Empty
        End Function
        Function DecodeStringAt20726Len12() As String
            Return String.Empty
        End Function
        Function DecodeStringAt2098Len24() As String
            Return String.Empty
        End Function
        Function DecodeStringAt21382Len180() As String
            Return String.Empty
        End Function
        Function DecodeStringAt2160Len18() As String
            Return String.Empty
        End Function
        Function DecodeStringAt21614Len12() As String
            Return String.Empty
        End Function
        Function DecodeStringAt21702Len64() As String
            Return String.Empty
        End Function
        Function DecodeStringAt21730Len22() As String
            Return String.Empty
        End Function
        Function DecodeStringAt2192Len18() As String
            Return String.Empty
        End Function
        Function DecodeStringAt2208Len2() As String
            Return String.Empty
        End Function
        Function DecodeStringAt22180Len50() As String
            Return String.Empty
        End Function
        Function DecodeStringAt22456Len12() As String
            Return String.Empty
        End Function
        Function DecodeStringAt22468Len24() As String
            Return String.Empty
        End Function
        Function DecodeStringAt22998Len80() As String
            Return String.Empty
        End Function
        Function DecodeStringAt22998Len92() As String
            Return String.Empty
        End Function
        Function DecodeStringAt23582Len482() As String
            Return String.Empty
        End Function
        Function DecodeStringAt2400Len16() As String
            Return String.Empty
        End Function
        Function DecodeStringAt24064Len24() As String
            Return String.Empty
        End Function
        Function DecodeStringAt2418Len10() As String
            Return String.Empty
        End Function
        Function DecodeStringAt24326Len74() As String
            Return String.Empty
        End Function
        Function DecodeStringAt24672Len64() As String
            Return String.Empty
        End Function
        Function DecodeStringAt24736Len18() As String
            Return String.Empty
        End Function
        Function DecodeStringAt24776Len84() As String
            Return String.Empty
        End Function
        Function DecodeStringAt27072Len26() As String
            Return String.Empty
        End Function
        Function DecodeStringAt27098Len24() As String
            Return String.Empty
        End Function
        Function DecodeStringAt27610Len168() As String
            Return String.Empty
        End Function
        Function DecodeStringAt27626Len6() As String
            Return String.Empty
        End Function
        Function DecodeStringAt27692Len8() As String
            Return String.Empty
        End Function
        Function DecodeStringAt27778Len24() As String
            Return String.Empty
        End Function
        Function DecodeStringAt27850Len20() As String
            Return String.Empty
        End Function
        Function DecodeStringAt2818Len10() As String
            Return String.Empty
        End Function
        Function DecodeStringAt2880Len248() As String
            Return String.Empty
        End Function
        Function DecodeStringAt28850Len36() As String
            Return String.Empty
        End Function
        Function DecodeStringAt28886Len38() As String
            Return String.Empty
        End Function
        Function DecodeStringAt28962Len26() As String
            Return String.Empty
        End Function
        Function DecodeStringAt2928Len6() As String
            Return String.Empty
        End Function
        Function DecodeStringAt29448Len92() As String
            Return String.Empty
        End Function
        Function DecodeStringAt29722Len198() As String
            Return String.Empty
        End Function
        Function DecodeStringAt2992Len8() As String
            Return String.Empty
        End Function
        Function DecodeStringAt3028Len10() As String
            Return String.Empty
        End Function
        Function DecodeStringAt30570Len54() As String
            Return String.Empty
        End Function
        Function DecodeStringAt30646Len120() As String
            Return String.Empty
        End Function
        Function DecodeStringAt3094Len2() As String
            Return String.Empty
        End Function
        Function DecodeStringAt31140Len14() As String
            Return String.Empty
        End Function
        Function DecodeStringAt3128Len14() As String
            Return String.Empty
        End Function
        Function DecodeStringAt31320Len48() As String
            Return String.Empty
        End Function
        Function DecodeStringAt31482Len84() As String
            Return String.Empty
        End Function
        Function DecodeStringAt31874Len24() As String
            Return String.Empty
        End Function
        Function DecodeStringAt32078Len160() As String
            Return String.Empty
        End Function
        Function DecodeStringAt32426Len24() As String
            Return String.Empty
        End Function
        Function DecodeStringAt32548Len112() As String
            Return String.Empty
        End Function
        Function DecodeStringAt32806Len122() As String
            Return String.Empty
        End Function
        Function DecodeStringAt33518Len98() As String
            Return String.Empty
        End Function
        Function DecodeStringAt33684Len58() As String
            Return String.Empty
        End Function
        Function DecodeStringAt34206Len140() As String
            Return String.Empty
        End Function
        Function DecodeStringAt34206Len152() As String
            Return String.Empty
        End Function
        Function DecodeStringAt34742Len24() As String
            Return String.Empty
        End Function
        Function DecodeStringAt35276Len212() As String
            Return String.Empty
        End Function
        Function DecodeStringAt35488Len142() As String
            Return String.Empty
        End Function
        Function DecodeStringAt35654Len32() As String
            Return String.Empty
        End Function
        Function DecodeStringAt36268Len202() As String
            Return String.Empty
        End Function
        Function DecodeStringAt3648Len22() As String
            Return String.Empty
        End Function
        Function DecodeStringAt3762Len302() As String
            Return String.Empty
        End Function
        Function DecodeStringAt3776Len16() As String
            Return String.Empty
        End Function
        Function DecodeStringAt3818Len10() As String
            Return String.Empty
        End Function
        Function DecodeStringAt38196Len20() As String
            Return String.Empty
        End Function
        Function DecodeStringAt38328Len20() As String
            Return String.Empty
        End Function
        Function DecodeStringAt3848Len10() As String
            Return String.Empty
        End Function
        Function DecodeStringAt38632Len108() As String
            Return String.Empty
        End Function
        Function DecodeStringAt386Len10() As String
            Return String.Empty
        End Function
        Function DecodeStringAt38730Len10() As String
            Return String.Empty
        End Function
        Function DecodeStringAt3980Len12() As String
            Return String.Empty
        End Function
        Function DecodeStringAt40332Len30() As String
            Return String.Empty
        End Function
        Function DecodeStringAt40674Len84() As String
            Return String.Empty
        End Function
        Function DecodeStringAt40758Len32() As String
            Return String.Empty
        End Function
        Function DecodeStringAt40812Len182() As String
            Return String.Empty
        End Function
        Function DecodeStringAt41194Len110() As String
            Return String.Empty
        End Function
        Function DecodeStringAt41610Len14() As String
            Return String.Empty
        End Function
        Function DecodeStringAt41628Len98() As String
            Return String.Empty
        End Function
        Function DecodeStringAt41776Len90() As String
            Return String.Empty
        End Function
        Function DecodeStringAt41950Len34() As String
            Return String.Empty
        End Function
        Function DecodeStringAt42164Len52() As String
            Return String.Empty
        End Function
        Function DecodeStringAt42552Len66() As String
            Return String.Empty
        End Function
        Function DecodeStringAt438Len20() As String
            Return String.Empty
        End Function
        Function DecodeStringAt44094Len86() As String
            Return String.Empty
        End Function
        Function DecodeStringAt44180Len26() As String
            Return String.Empty
        End Function
        Function DecodeStringAt44206Len24() As String
            Return String.Empty
        End Function
        Function DecodeStringAt44770Len62() As String
            Return String.Empty
        End Function
        Function DecodeStringAt4660Len112() As String
            Return String.Empty
        End Function
        Function DecodeStringAt46684Len66() As String
            Return String.Empty
        End Function
        Function DecodeStringAt47164Len16() As String
            Return String.Empty
        End Function
        Function DecodeStringAt47272Len168() As String
            Return String.Empty
        End Function
        Function DecodeStringAt47778Len16() As String
            Return String.Empty
        End Function
        Function DecodeStringAt484Len10() As String
            Return String.Empty
        End Function
        Function DecodeStringAt50536Len68() As String
            Return String.Empty
        End Function
        Function DecodeStringAt50536Len80() As String
            Return String.Empty
        End Function
        Function DecodeStringAt506Len20() As String
            Return String.Empty
        End Function
        Function DecodeStringAt50712Len80() As String
            Return String.Empty
        End Function
        Function DecodeStringAt50918Len8() As String
            Return String.Empty
        End Function
        Function DecodeStringAt5108Len2() As String
            Return String.Empty
        End Function
        Function DecodeStringAt51398Len16() As String
            Return String.Empty
        End Function
        Function DecodeStringAt51824Len8() As String
            Return String.Empty
        End Function
        Function DecodeStringAt52012Len306() As String
            Return String.Empty
        End Function
        Function DecodeStringAt52242Len16() As String
            Return String.Empty
        End Function
        Function DecodeStringAt5230Len10() As String
            Return String.Empty
        End Function
        Function DecodeStringAt5298Len4() As String
            Return String.Empty
        End Function
        Function DecodeStringAt530Len16() As String
            Return String.Empty
        End Function
        Function DecodeStringAt53200Len316() As String
            Return String.Empty
        End Function
        Function DecodeStringAt54472Len18() As String
            Return String.Empty
        End Function
        Function DecodeStringAt54680Len92() As String
            Return String.Empty
        End Function
        Function DecodeStringAt55034Len24() As String
            Return String.Empty
        End Function
        Function DecodeStringAt5520Len20() As String
            Return String.Empty
        End Function
        Function DecodeStringAt5520Len90() As String
            Return String.Empty
        End Function
        Function DecodeStringAt55304Len38() As String
            Return String.Empty
        End Function
        Function DecodeStringAt55628Len30() As String
            Return String.Empty
        End Function
        Function DecodeStringAt56830Len24() As String
            Return String.Empty
        End Function
        Function DecodeStringAt56854Len176() As String
            Return String.Empty
        End Function
        Function DecodeStringAt57666Len24() As String
            Return String.Empty
        End Function
        Function DecodeStringAt58168Len46() As String
            Return String.Empty
        End Function
        Function DecodeStringAt59164Len24() As String
            Return String.Empty
        End Function
        Function DecodeStringAt600Len16() As String
            Return String.Empty
        End Function
        Function DecodeStringAt6026Len8() As String
            Return String.Empty
        End Function
        Function DecodeStringAt620Len14() As String
            Return String.Empty
        End Function
        Function DecodeStringAt62Len4() As String
            Return String.Empty
        End Function
        Function DecodeStringAt638Len6() As String
            Return String.Empty
        End Function
        Function DecodeStringAt6456Len32() As String
            Return String.Empty
        End Function
        Function DecodeStringAt648Len8() As String
            Return String.Empty
        End Function
        Function DecodeStringAt660Len10() As String
            Return String.Empty
        End Function
        Function DecodeStringAt7102Len16() As String
            Return String.Empty
        End Function
        Function DecodeStringAt7250Len12() As String
            Return String.Empty
        End Function
        Function DecodeStringAt742Len14() As String
            Return String.Empty
        End Function
        Function DecodeStringAt742Len2() As String
            Return String.Empty
        End Function
        Function DecodeStringAt756Len10() As String
            Return String.Empty
        End Function
        Function DecodeStringAt790Len78() As String
            Return String.Empty
        End Function
        Function DecodeStringAt8250Len64() As String
            Return String.Empty
        End Function
        Function DecodeStringAt8650Len182() As String
            Return String.Empty
        End Function
        Function DecodeStringAt9046Len16() As String
            Return String.Empty
        End Function
        Function DecodeStringAt9396Len68() As String
            Return String.Empty
        End Function
        Function DecodeStringAt9396Len80() As String
            Return String.Empty
        End Function
        Function ReadAt10086Length20() As String
            Return String.Empty
        End Function
        Function ReadAt10108Length14() As String
            Return String.Empty
        End Function
        Function ReadAt10126Length20() As String
            Return String.Empty
        End Function
        Function ReadAt10148Length22() As String
            Return String.Empty
        End Function
        Function ReadAt10242Length14() As String
            Return String.Empty
        End Function
        Function ReadAt10498Length18() As String
            Return String.Empty
        End Function
        Function ReadAt10870Length52() As String
            Return String.Empty
        End Function
        Function ReadAt1124Length22() As String
            Return String.Empty
        End Function
        Function ReadAt12376Length20() As String
            Return String.Empty
        End Function
        Function ReadAt12788Length78() As String
            Return String.Empty
        End Function
        Function ReadAt14226Length22() As String
            Return String.Empty
        End Function
        Function ReadAt14708Length310() As String
            Return String.Empty
        End Function
        Function ReadAt14946Length18() As String
            Return String.Empty
        End Function
        Function ReadAt15002Length16() As String
            Return String.Empty
        End Function
        Function ReadAt17032Length104() As String
            Return String.Empty
        End Function
        Function ReadAt1830Length188() As String
            Return String.Empty
        End Function
        Function ReadAt1854Length22() As String
            Return String.Empty
        End Function
        Function ReadAt1986Length16() As String
            Return String.Empty
        End Function
        Function ReadAt20738Length360() As String
            Return String.Empty
        End Function
        Function ReadAt2122Length22() As String
            Return String.Empty
        End Function
        Function ReadAt21830Length62() As String
            Return String.Empty
        End Function
        Function ReadAt21830Length74() As String
            Return String.Empty
        End Function
        Function ReadAt2346Length16() As String
            Return String.Empty
        End Function
        Function ReadAt27166Length174() As String
            Return String.Empty
        End Function
        Function ReadAt27870Length92() As String
            Return String.Empty
        End Function
        Function ReadAt28390Length72() As String
            Return String.Empty
        End Function
        Function ReadAt28462Length44() As String
            Return String.Empty
        End Function
        Function ReadAt28516Length334() As String
            Return String.Empty
        End Function
        Function ReadAt28924Length38() As String
            Return String.Empty
        End Function
        Function ReadAt29400Length24() As String
            Return String.Empty
        End Function
        Function ReadAt30546Length24() As String
            Return String.Empty
        End Function
        Function ReadAt31064Length76() As String
            Return String.Empty
        End Function
        Function ReadAt31800Length24() As String
            Return String.Empty
        End Function
        Function ReadAt31944Length134() As String
            Return String.Empty
        End Function
        Function ReadAt32238Length62() As String
            Return String.Empty
        End Function
        Function ReadAt32950Length84() As String
            Return String.Empty
        End Function
        Function ReadAt33230Length182() As String
            Return String.Empty
        End Function
        Function ReadAt34358Length124() As String
            Return String.Empty
        End Function
        Function ReadAt35182Length22() As String
            Return String.Empty
        End Function
        Function ReadAt36956Length822() As String
            Return String.Empty
        End Function
        Function ReadAt37778Length78() As String
            Return String.Empty
        End Function
        Function ReadAt38540Length80() As String
            Return String.Empty
        End Function
        Function ReadAt38540Length92() As String
            Return String.Empty
        End Function
        Function ReadAt39786Length80() As String
            Return String.Empty
        End Function
        Function ReadAt41340Length114() As String
            Return String.Empty
        End Function
        Function ReadAt41866Length84() As String
            Return String.Empty
        End Function
        Function ReadAt41984Length180() As String
            Return String.Empty
        End Function
        Function ReadAt42444Length28() As String
            Return String.Empty
        End Function
        Function ReadAt42472Length24() As String
            Return String.Empty
        End Function
        Function ReadAt4286Length20() As String
            Return String.Empty
        End Function
        Function ReadAt42936Length50() As String
            Return String.Empty
        End Function
        Function ReadAt43258Length118() As String
            Return String.Empty
        End Function
        Function ReadAt44418Length22() As String
            Return String.Empty
        End Function
        Function ReadAt44746Length24() As String
            Return String.Empty
        End Function
        Function ReadAt45020Length238() As String
            Return String.Empty
        End Function
        Function ReadAt45418Length24() As String
            Return String.Empty
        End Function
        Function ReadAt47038Length92() As String
            Return String.Empty
        End Function
        Function ReadAt4772Length336() As String
            Return String.Empty
        End Function
        Function ReadAt4786Length14() As String
            Return String.Empty
        End Function
        Function ReadAt4824Length12() As String
            Return String.Empty
        End Function
        Function ReadAt4854Length14() As String
            Return String.Empty
        End Function
        Function ReadAt4928Length12() As String
            Return String.Empty
        End Function
        Function ReadAt4958Length14() As String
            Return String.Empty
        End Function
        Function ReadAt49812Length42() As String
            Return String.Empty
        End Function
        Function ReadAt49900Length22() As String
            Return String.Empty
        End Function
        Function ReadAt4990Length14() As String
            Return String.Empty
        End Function
        Function ReadAt5022Length14() As String
            Return String.Empty
        End Function
        Function ReadAt50262Length24() As String
            Return String.Empty
        End Function
        Function ReadAt50492Length22() As String
            Return String.Empty
        End Function
        Function ReadAt50894Length24() As String
            Return String.Empty
        End Function
        Function ReadAt51274Length64() As String
            Return String.Empty
        End Function
        Function ReadAt5136Length12() As String
            Return String.Empty
        End Function
        Function ReadAt5148Length82() As String
            Return String.Empty
        End Function
        Function ReadAt51760Length64() As String
            Return String.Empty
        End Function
        Function ReadAt52408Length180() As String
            Return String.Empty
        End Function
        Function ReadAt52672Length74() As String
            Return String.Empty
        End Function
        Function ReadAt52672Length86() As String
            Return String.Empty
        End Function
        Function ReadAt52758Length56() As String
            Return String.Empty
        End Function
        Function ReadAt53004Length22() As String
            Return String.Empty
        End Function
        Function ReadAt54868Length84() As String
            Return String.Empty
        End Function
        Function ReadAt55770Length90() As String
            Return String.Empty
        End Function
        Function ReadAt5610Length52() As String
            Return String.Empty
        End Function
        Function ReadAt56782Length28() As String
            Return String.Empty
        End Function
        Function ReadAt56810Length20() As String
            Return String.Empty
        End Function
        Function ReadAt5726Length14() As String
            Return String.Empty
        End Function
        Function ReadAt57456Length22() As String
            Return String.Empty
        End Function
        Function ReadAt58092Length76() As String
            Return String.Empty
        End Function
        Function ReadAt59210Length94() As String
            Return String.Empty
        End Function
        Function ReadAt6248Length24() As String
            Return String.Empty
        End Function
        Function ReadAt6502Length16() As String
            Return String.Empty
        End Function
        Function ReadAt8832Length182() As String
            Return String.Empty
        End Function
        Function ReadAt9180Length20() As String
            Return String.Empty
        End Function
        Function ReadAt9476Length780() As String
            Return String.Empty
        End Function
        Function ReadAt9490Length20() As String
            Return String.Empty
        End Function
        Function ReadAt9580Length12() As String
            Return String.Empty
        End Function
        Function ReadAt9620Length12() As String
            Return String.Empty
        End Function
        Function ReadAt9658Length10() As String
            Return String.Empty
        End Function
        Function ReadAt9696Length12() As String
            Return String.Empty
        End Function
        Function ReadAt9732Length8() As String
            Return String.Empty
        End Function
        Function ReadAt9766Length10() As String
            Return String.Empty
        End Function
        Function ReadAt9804Length12() As String
            Return String.Empty
        End Function
        Function ReadAt9846Length8() As String
            Return String.Empty
        End Function
        Function ReadAt9882Length12() As String
            Return String.Empty
        End Function
        Function ReadAt9924Length18() As String
            Return String.Empty
        End Function
        Function ReadAt9974Length20() As String
            Return String.Empty
        End Function
        Function ReadNameParameter() As String
            Return String.Empty
        End Function
    End Module
End Namespace
