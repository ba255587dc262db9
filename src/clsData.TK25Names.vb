Option Strict On
Option Explicit On

Imports System.Data.Common
Imports System.Drawing.Printing
Imports NORNERIO.Standard.BaseClasses
Imports NORNERIO.Standard.Components
Imports NORNERIO.Standard.WebTile
Imports Microsoft.VisualBasic.Logging
Imports Microsoft.Win32
Imports NetTopologySuite.Geometries
Imports OpenLocationCode.OpenLocationCode

Partial Public Class clsData
    ''' <summary>
    ''' Looks up the name printed on a TK25 sheet from its sheet number. The result depends only
    ''' on the argument. No field of the class is read or written and nothing is thrown. Every
    ''' path returns a string literal, so the result is never Nothing. For example, 3624 gives
    ''' "Hannover" and 3625 gives "Lehrte", while 3600 gives "" because no Case lists it.
    ''' </summary>
    Public Function GetTK25Name(TK25 As Integer) As String
        ' Select Case runs the first Case whose constant equals TK25, so each sheet number may
        ' appear only once; a second Case with the same number would never be reached. Names
        ' are not unique the other way round: several numbers return the same text, so a name
        ' cannot be turned back into one sheet number. The cases are kept in ascending order
        ' and grouped by their first two digits, which makes a doubled or absent number easy
        ' to spot when editing.
        Select Case TK25
            ' This is the only key below 1000. A sheet written with a leading zero, such as
            ' "0916", becomes 916 once parsed into an Integer, so that is the value that
            ' arrives here. To show it in four-digit form again, format it with "D4":
            ' 916.ToString("D4") gives "0916".
            Case 916
                ' The "(Sylt)" suffix is part of the returned text. A caller that compares the
                ' result with the bare place name "List" finds no match. The same
                ' trailing-parenthesis style appears later for Föhr, Amrum, Fehmarn and Darß
                ' sheets, so code that wants the plain place has to strip the bracketed part
                ' first.
                Return "List (Sylt)"
            ' The 10xx block covers only 1015 to 1019. A call with 1014 or 1020 falls through
            ' every Case in this block and returns "". The block has no entry at its western or
            ' eastern edge beyond these five.
            Case 1015
                Return "Westerland (Sylt)"
            ' Column 16 holds Sylt sheets in two blocks, 1016 Kampen and 1116 Morsum. Both carry
            ' the "(Sylt)" suffix, so the island can be read from the text, but only the number
            ' tells which block a sheet sits in.
            Case 1016
                Return "Kampen (Sylt)"
            Case 1017
                ' This is the first name with a non-ASCII character. Many entries carry
                ' umlauts or ß, so anything that stores, prints or sends the result needs an
                ' encoding that covers them.
                Return "Rodenäs"
            ' 1018 and 1019 end the 10xx block. The next block reaches five columns further east,
            ' to 1124. Row lengths therefore differ from block to block and cannot be worked out
            ' from one another; only the listed Case values mark where a block begins and ends.
            Case 1018
                Return "Hoyer"
            ' 1019 is the easternmost listed column of the 10xx block. 1020 returns "", while 1120
            ' in the block below returns "Ladelund". An empty result for one number says nothing
            ' about the number 100 higher.
            Case 1019
                Return "Tondern"
            ' Sylt runs down one column: 1015 Westerland, 1115 Rantum and 1215 Hörnum share
            ' the last two digits and step by 100 from block to block.
            Case 1115
                Return "Rantum (Sylt)"
            Case 1116
                Return "Morsum (Sylt)"
            ' The returned text keeps its abbreviations and full stops exactly as written. No
            ' normalisation happens anywhere in the method, so callers display and compare this
            ' literal form.
            Case 1117
                Return "Friedr.-Wilh-Lübke-Koog"
            Case 1118
                Return "Neukirchen"
            Case 1119
                Return "Süderlügum"
            Case 1120
                Return "Ladelund"
            Case 1121
                Return "Medelby"
            ' "Flensburg (Nord)" is 1122 and "Flensburg (Süd)" is 1222. A Nord/Süd pair
            ' differs by 100, the next block down, and keeps the same last two digits. Other
            ' pairs follow the same rule, for example Stade Nord 2322 and Stade Süd 2422, or
            ' Magdeburg Nord 3835 and Magdeburg Süd 3935.
            Case 1122
                Return "Flensburg (Nord)"
            Case 1123
                Return "Glücksburg"
            ' 1124 is the last listed column of the 11xx block, so 1125 returns "". The next block
            ' does list 1225 and 1226. A gap at the end of one block does not carry over to the
            ' block below.
            Case 1124
                Return "Westerholz"
            Case 1215
                Return "Hörnum (Sylt)"
            ' The island suffixes are not applied to every sheet on an island: 1216 "Borgsum" has
            ' none, while its neighbour 1217 "Midlum (Föhr)" and 1316 "Nieblum (Föhr)" do.
            ' Grouping sheets by island therefore cannot rely on the suffix alone; it needs the
            ' sheet numbers.
            Case 1216
                Return "Borgsum"
            Case 1217
                Return "Midlum (Föhr)"
            Case 1218
                Return "Niebüll"
            Case 1219
                Return "Leck"
            Case 1220
                Return "Achtrup"
            Case 1221
                Return "Wallsbüll"
            Case 1222
                Return "Flensburg (Süd)"
            Case 1223
                Return "Husby"
            Case 1224
                Return "Sterup"
            ' 1225 and 1226 both return "Gelting/Oehe". The slash is part of the name, as in
            ' "Wittstock/Dosse", "Schwedt/Oder" and "Lübben/Spreewald". A name used as a file
            ' name would split into a folder and a file at that point.
            Case 1225
                Return "Gelting/Oehe"
            Case 1226
                Return "Gelting/Oehe"
            ' The 13xx block starts at column 15, the 14xx and 15xx blocks at column 17, and the
            ' 16xx block again at 17. The first valid number of a block cannot be computed from
            ' the block above, so a loop over one block must use the listed cases.
            Case 1315
                Return "Kniepsand (Amrum)"
            Case 1316
                Return "Nieblum (Föhr)"
            Case 1317
                Return "Wyk (Föhr)"
            Case 1318
                Return "Ockholm"
            Case 1319
                Return "Bredstedt"
            Case 1320
                Return "Drelsdorf"
            Case 1321
                Return "Jörl"
            Case 1322
                Return "Eggebek"
            Case 1323
                Return "Satrup"
            Case 1324
                Return "Süderbrarup"
            Case 1325
                Return "Kappeln"
            Case 1326
                Return "Olpenitzdorf"
            ' The value is a German description rather than a place name, and it contains a
            ' comma, so a comma-separated export of names has to quote it. 1444 "Insel
            ' Hiddensee" is the sheet directly below, 100 higher with the same last two
            ' digits. The 13xx block jumps from 1326 to 1344, and the numbers between return
            ' "".
            Case 1344
                Return "nördliches Hiddensee, ohne offizielle Bezeichnung"
            Case 1345
                Return "Wiek"
            Case 1346
                Return "Altenkirchen"
            ' 1417 starts the 14xx block two columns further east than 1315 started the 13xx
            ' block. 1415 and 1416 therefore return "", although 1315 and 1316 one block up return
            ' names.
            Case 1417
                Return "Pellworm"
            Case 1418
                Return "Nordstrandischmoor"
            Case 1419
                Return "Wobbenbüll"
            Case 1420
                Return "Hattstedt"
            Case 1421
                Return "Viöl"
            Case 1422
                Return "Jübek"
            Case 1423
                Return "Schleswig"
            Case 1424
                Return "Brodersby"
            Case 1425
                Return "Holzdorf"
            Case 1426
                Return "Damp"
            ' The 14xx block has three separate runs: 1417 to 1426, 1432 to 1433 and 1444 to
            ' 1448. Numbers between them, such as 1430, are not listed and return "".
            Case 1432
                Return "Westermarkelsdorf"
            Case 1433
                Return "Puttgarden"
            Case 1444
                Return "Insel Hiddensee"
            Case 1445
                Return "Trent"
            Case 1446
                Return "Glowe"
            Case 1447
                Return "Sassnitz"
            ' Like 1344, this is a descriptive text with a comma in it rather than a place
            ' name.
            Case 1448
                Return "östlich Saßnitz, ohne offizielle Bezeichnung"
            ' The 15xx block has three runs: 1517 to 1528, 1532 to 1533, and 1540 to 1547. Numbers
            ' between the runs, such as 1530 or 1535, reach Case Else and return "".
            Case 1517
                Return "Süderoog"
            Case 1518
                Return "Südfall"
            Case 1519
                Return "Simonsberg"
            Case 1520
                Return "Husum"
            Case 1521
                Return "Ostenfeld (bei Husum)"
            Case 1522
                Return "Hollingstedt"
            Case 1523
                Return "Kropp"
            Case 1524
                Return "Hütten"
            Case 1525
                Return "Eckernförde"
            Case 1526
                Return "Altenholz"
            Case 1527
                Return "Laboe"
            Case 1528
                Return "Wisch"
            ' 1532 and 1533 form the middle run of the 15xx block. Only 1532 carries the
            ' "(Fehmarn)" suffix; 1533 returns the bare "Burg".
            Case 1532
                Return "Landkirchen (Fehmarn)"
            Case 1533
                Return "Burg"
            ' 1540 opens the eastern run of the 15xx block. The 16xx block has an eastern run that
            ' starts at the same column, 1640, so both blocks skip the columns in the low thirties
            ' in a similar way.
            Case 1540
                Return "Ibenhorst"
            Case 1541
                Return "Prerow (Darß)"
            Case 1542
                Return "Zingst"
            Case 1543
                Return "Hohendorf"
            Case 1544
                Return "Klausdorf"
            Case 1545
                Return "Gingst"
            ' The island is spelled out here as "auf Rügen" rather than in a trailing parenthesis,
            ' so both forms occur side by side. Code that strips only bracketed qualifiers leaves
            ' this name unchanged.
            Case 1546
                Return "Bergen auf Rügen"
            Case 1547
                Return "Binz"
            ' The name starts with the abbreviation "St." followed by a full stop. "St. Wendel"
            ' and "St. Blasien" do the same, while 6942 "Sankt Englmar" spells the word out. A
            ' name search for one form does not find the other.
            Case 1617
                Return "St. Peter-Ording"
            Case 1618
                Return "Garding"
            Case 1619
                Return "Tönning"
            Case 1620
                Return "Friedrichstadt"
            Case 1621
                Return "Erfde"
            Case 1622
                Return "Meggerdorf"
            Case 1623
                Return "Owschlag"
            Case 1624
                Return "Rendsburg"
            Case 1625
                Return "Bredenbek"
            Case 1626
                Return "Kiel"
            Case 1627
                Return "Heikendorf"
            Case 1628
                Return "Schönberg (Holstein)"
            Case 1629
                Return "Panker"
            Case 1630
                Return "Hohwacht"
            Case 1631
                Return "Heiligenhafen"
            ' Names containing ß are returned exactly as written. An ordinal comparison treats
            ' "Großenbrode" and "Grossenbrode" as different strings, so a caller comparing against
            ' text typed without ß gets no match.
            Case 1632
                Return "Großenbrode"
            ' The 16xx block has two runs, 1617 to 1632 and 1640 to 1648. 1633 to 1639 fall to
            ' Case Else and return "".
            Case 1640
                Return "Wustrow"
            Case 1641
                Return "Born (Darß)"
            Case 1642
                Return "Barth"
            Case 1643
                Return "Niepars"
            ' 1744, one block down, returns "Stralsund-Andershof", which begins with this sheet's
            ' name followed by a hyphen. A StartsWith test for "Stralsund" matches both sheets,
            ' while an equality test matches only this one.
            Case 1644
                Return "Stralsund"
            Case 1645
                Return "Samtens"
            Case 1646
                Return "Putbus"
            Case 1647
                Return "Zirkow"
            Case 1648
                Return "Sellin"
            Case 1717
                Return "Böhl"
            Case 1718
                Return "Vollerwiek"
            Case 1719
                Return "Wesselburen"
            Case 1720
                Return "Weddingstedt"
            Case 1721
                Return "Tellingstedt"
            Case 1722
                Return "Dellstedt"
            Case 1723
                Return "Hamdorf"
            Case 1724
                Return "Bokelholm"
            Case 1725
                Return "Westensee"
            Case 1726
                Return "Flintbek"
            Case 1727
                Return "Preetz"
            Case 1728
                Return "Selent"
            Case 1729
                Return "Lütjenburg"
            Case 1730
                Return "Wangels"
            ' 2815 returns the plain "Oldenburg". An equality test for "Oldenburg" matches 2815
            ' alone, while a StartsWith test matches both 2815 and this sheet.
            Case 1731
                Return "Oldenburg (in Holstein)"
            Case 1732
                Return "Dahme"
            ' 1739 opens the eastern run of the 17xx block. 1733 to 1738 have no Case and return
            ' "". The western run ends at 1732.
            Case 1739
                Return "Graal Müritz"
            Case 1740
                Return "Ribnitz-Damgarten"
            Case 1741
                Return "Trinwillershagen"
            Case 1742
                Return "Velgast"
            Case 1743
                Return "Richtenberg"
            Case 1744
                Return "Stralsund-Andershof"
            Case 1745
                Return "Brandshagen"
            Case 1746
                Return "Zudar"
            Case 1747
                Return "Zickersches Höft"
            Case 1748
                Return "Thiessow"
            Case 1749
                Return "Greifswalder Oie"

            ' 1818 starts the 18xx block one column further east than the 17xx block began (1717).
            ' 1817 therefore returns "".
            Case 1818
                Return "Blauort"
            Case 1819
                Return "Büsum"
            Case 1820
                Return "Heide"
            Case 1821
                Return "Nordhastedt"
            Case 1822
                Return "Hanerau-Hademarschen"
            Case 1823
                Return "Todenbüttel"
            Case 1824
                Return "Bargstedt"
            Case 1825
                Return "Nortorf"
            Case 1826
                Return "Bordesholm"
            Case 1827
                Return "Wankendorf"
            Case 1828
                Return "Plön"
            Case 1829
                Return "Eutin"
            Case 1830
                Return "Neustadt (in Holstein)"
            Case 1831
                Return "Grömitz"
            Case 1832
                Return "Kellenhusen"
            ' The 18xx block skips 1833 and 1834, so 1832 "Kellenhusen" is followed directly by
            ' 1835. Both skipped numbers return "".
            Case 1835
                Return "Rerik"
            Case 1836
                Return "Kühlungsborn"
            Case 1837
                Return "Bad Doberan"
            ' 1938, one block down, returns the plain "Rostock". The hyphenated name on this sheet
            ' begins with it, so a StartsWith test on "Rostock" matches both. The hyphenated sheet
            ' is the one 100 lower.
            Case 1838
                Return "Rostock-Warnemünde"
            Case 1839
                Return "Bentwisch"
            Case 1840
                Return "Gresenhorst"
            Case 1841
                Return "Marlow"
            Case 1842
                Return "Drechow"
            Case 1843
                Return "Franzenburg"
            Case 1844
                Return "Grimmen"
            Case 1845
                Return "Horst"
            ' Direction suffixes are written in several forms across the table: " Nord" as here, "
            ' (Nord)" as in 1122, "-Nord" as in 6711, and a compound such as "Nordwest". Code that
            ' detects or strips the direction has to handle each form. 3544 even uses the single
            ' letter "N".
            Case 1846
                Return "Greifswald Nord"
            Case 1847
                Return "Lubmin"
            Case 1848
                Return "Kröslin"
            Case 1849
                Return "Karlshagen"

            ' 1918 starts the 19xx block. 1917 returns "", although 1817 was also unlisted, so
            ' both blocks share column 18 as their western edge.
            Case 1918
                Return "Trischen"
            Case 1919
                Return "Dieksand"
            Case 1920
                Return "Meldorf"
            Case 1921
                Return "Süderhastedt"
            Case 1922
                Return "Schenefeld"
            Case 1923
                Return "Hohenwestedt"
            Case 1924
                Return "Hennstedt"
            Case 1925
                Return "Neumünster"
            Case 1926
                Return "Boostedt"
            Case 1927
                Return "Trappenkamp"
            Case 1928
                Return "Seedorf"
            Case 1929
                Return "Ahrensbök"
            Case 1930
                Return "Scharbeutz"
            Case 1931
                Return "Pelzerhaken"
            Case 1932
                Return "Warnkenhagen"
            Case 1933
                Return "Gr. Klütz-Höved"
            Case 1934
                Return "Kaltenhof"
            Case 1935
                Return "Boiensdorf"
            Case 1936
                Return "Kröpelin"
            Case 1937
                Return "Hanstorf"
            Case 1938
                Return "Rostock"
            Case 1939
                Return "Dummersdorf"
            Case 1940
                Return "Tessin"
            Case 1941
                Return "Thelkow"
            Case 1942
                Return "Triebses"
            Case 1943
                Return "Glewitz"
            Case 1944
                Return "Rakow"
            Case 1945
                Return "Griebenow"
            ' 1846 "Greifswald Nord" is exactly 100 lower. The plain-named sheet lies one block
            ' below its Nord sheet, the same step as between 3524 "Hannover Nord" and 3624
            ' "Hannover".
            Case 1946
                Return "Greifswald"
            Case 1947
                Return "Kemnitz"
            Case 1948
                Return "Wolgast"
            Case 1949
                Return "Zinnowitz"
            ' 1950 ends the 19xx block. That block runs from 1918 to 1950 with no gap,
            ' thirty-three cases in a row, so every number in that range returns a non-empty name.
            Case 1950
                Return "Koserow"
            ' 2016 starts the 20xx block two columns west of where the 19xx block started. Block
            ' starts move in both directions, so 2016 returns a name while 1916 returns "".
            Case 2016
                Return "Neuwerk West"
            Case 2017
                Return "Neuwerk Ost"
            ' The 20xx block skips 2018, so GetTK25Name(2018) falls to Case Else and returns
            ' "".
            Case 2019
                Return "Kaiser-Wilhelm-Koog"
            Case 2020
                Return "Marne"
            Case 2021
                Return "Burg (Dithm)"
            Case 2022
                Return "Wilster"
            Case 2023
                Return "Itzehoe"
            Case 2024
                Return "Kellinghusen"
            Case 2025
                Return "Bad Bramstedt"
            Case 2026
                Return "Hartenholm"
            Case 2027
                Return "Bad Segeberg"
            Case 2028
                Return "Pronstorf"
            Case 2029
                Return "Stockelsdorf"
            Case 2030
                Return "Bad Schwartau"
            Case 2031
                Return "Travemünde"
            Case 2032
                Return "Klütz"
            Case 2033
                Return "Boltenhagen"
            ' "Insel" stands before the island name here and in 1444, 2306 and 2406. Other islands
            ' appear in a trailing parenthesis instead. Code that groups sheets by island needs
            ' both patterns.
            Case 2034
                Return "Insel Poel"
            Case 2035
                Return "Neuburg-Steinhausen"
            Case 2036
                Return "Kirch-Muslow"
            Case 2037
                Return "Satow"
            Case 2038
                Return "Schwaan"
            Case 2039
                Return "Laage-Kronskamp"
            Case 2040
                Return "Laage"
            Case 2041
                Return "Walkendorf"
            Case 2042
                Return "Gnoien"
            Case 2043
                Return "Dargun Nord"
            Case 2044
                Return "Demmin"
            Case 2045
                Return "Bentzin"
            Case 2046
                Return "Jarmen"
            Case 2047
                Return "Züssow"
            Case 2048
                Return "Rubkow"
            Case 2049
                Return "Lassan"
            Case 2050
                Return "Bansin"
            ' 2051 ends the 20xx block. That block runs from column 16 to 51, and 2018 is the only
            ' number in that range without a Case.
            Case 2051
                Return "Ahlbeck"
            ' 2118 returns the plain "Cuxhaven". This West sheet is 1 lower, the column to its
            ' west, the same step as 4443 "Torgau West" to 4444 "Torgau" and 4449 to 4450 for
            ' Senftenberg.
            Case 2117
                Return "Cuxhaven West"
            Case 2118
                Return "Cuxhaven"
            Case 2119
                Return "Otterndorf"
            Case 2120
                Return "Brunsbüttel"
            Case 2121
                Return "Freiburg (Elbe)"
            Case 2122
                Return "Krempe"
            Case 2123
                Return "Lägerdorf"
            Case 2124
                Return "Brande-Hörnerkirchen"
            Case 2125
                Return "Kaltenkirchen"
            Case 2126
                Return "Kisdorf"
            Case 2127
                Return "Süllfeld"
            Case 2128
                Return "Bad Oldesloe"
            ' The direction here follows a hyphen ("Lübeck-West", "Lübeck-Ost"), whereas 2016 and
            ' 2017 put it after a space. Splitting a name on spaces finds the direction in one
            ' pair but not in the other.
            Case 2129
                Return "Lübeck-West"
            Case 2130
                Return "Lübeck-Ost"
            Case 2131
                Return "Schönberg"
            Case 2132
                Return "Mallentin"
            Case 2133
                Return "Grevensmühlen"
            Case 2134
                Return "Wismar"
            Case 2135
                Return "Zurow"
            Case 2136
                Return "Neukloster"
            Case 2137
                Return "Bützow"
            Case 2138
                Return "Lüssow"
            Case 2139
                Return "Güstrow"
            Case 2140
                Return "Diekhof"
            Case 2141
                Return "Jördenstorf"
            Case 2142
                Return "Neukalen"
            Case 2143
                Return "Dargun Süd"
            Case 2144
                Return "Beggerow"
            Case 2145
                Return "Daberkow"
            Case 2146
                Return "Kriem"
            Case 2147
                Return "Medow"
            Case 2148
                Return "Anklam"
            Case 2149
                Return "Usedom"
            Case 2150
                Return "Zirchow"
            ' 2151 ends the 21xx block, and the next Case is 2209. Every number from 2152 to 2208
            ' returns "".
            Case 2151
                Return "Kammike"
            ' 2209 starts the 22xx block at column 09, eight columns west of where the 21xx block
            ' began (2117).
            Case 2209
                Return "Norderney"
            Case 2210
                Return "Langeoog West"
            Case 2211
                Return "Langeoog Ost"
            Case 2212
                Return "Spiekeroog"
            Case 2213
                Return "Wangerooge"
            Case 2214
                Return "Alte Mellum"
            ' 2214 "Alte Mellum" is followed directly by 2217, so 2215 and 2216 return "". The
            ' 22xx block has two runs: 2209 to 2214 and 2217 to 2251.
            Case 2217
                Return "Nordholz"
            Case 2218
                Return "Wanna"
            Case 2219
                Return "Ihlienworth"
            Case 2220
                Return "Cadenberge"
            Case 2221
                Return "Wischhafen"
            Case 2222
                Return "Glückstadt"
            Case 2223
                Return "Elmshorn"
            Case 2224
                Return "Barmstedt"
            Case 2225
                Return "Quickborn"
            Case 2226
                Return "Tangstedt"
            Case 2227
                Return "Bargteheide"
            Case 2228
                Return "Steinburg"
            Case 2229
                Return "Berkenthin"
            Case 2230
                Return "Ratzeburg"
            Case 2231
                Return "Carlow"
            Case 2232
                Return "Gadebusch"
            Case 2233
                Return "Mühlen Eichsen"
            Case 2234
                Return "Bad Kleinen"
            Case 2235
                Return "Ventschow"
            Case 2236
                Return "Sternberg"
            Case 2237
                Return "Warriow"
            Case 2238
                Return "Prüzen"
            ' "Güstrow" is also returned for 2139, one block up in the same column.
            Case 2239
                Return "Güstrow"
            Case 2240
                Return "Lalendorf"
            Case 2241
                Return "Teterow"
            Case 2242
                Return "Malchin"
            Case 2243
                Return "Ivenack"
            Case 2244
                Return "Sarow"
            Case 2245
                Return "Gültz"
            Case 2246
                Return "Siedenbollentin"
            Case 2247
                Return "Spantekow"
            Case 2248
                Return "Ducherow"
            Case 2249
                Return "Leopoldshagen"
            Case 2250
                Return "Ueckermünde"
            ' 2251 ends the 22xx block at column 51, the same eastern edge as 2151 one block up.
            Case 2251
                Return "Altwarp"
            ' This entry combines the leading "Insel" with a parenthesised "(Nord)", and 2406
            ' completes the pair one block down with "(Süd)". Stripping only one kind of
            ' decoration leaves the other in the result.
            Case 2306
                Return "Insel Borkum (Nord)"
            Case 2307
                Return "Juist West"
            Case 2308
                Return "Juist Ost"
            Case 2309
                Return "Hage"
            Case 2310
                Return "Dornum"
            Case 2311
                Return "Esens"
            Case 2312
                Return "Carolinensiel"
            Case 2313
                Return "Wangerland"
            Case 2314
                Return "Hooksiel"
            Case 2315
                Return "Langwarden"
            Case 2316
                Return "Schmargen"
            Case 2317
                Return "Langen"
            Case 2318
                Return "Drangenstedt"
            Case 2319
                Return "Bad Bederkesa"
            Case 2320
                Return "Lamstedt"
            Case 2321
                Return "Himmelepforten"
            Case 2322
                Return "Stade Nord"
            Case 2323
                Return "Uetersen"
            Case 2324
                Return "Pinneberg"
            Case 2325
                Return "Niendorf"
            Case 2326
                Return "Bramfeld"
            Case 2327
                Return "Ahrensburg"
            Case 2328
                Return "Trittau"
            Case 2329
                Return "Breitenfelde"
            Case 2330
                Return "Mölln"
            Case 2331
                Return "Mustin"
            Case 2332
                Return "Roggendorf"
            Case 2333
                Return "Lützow"
            ' 2434, one block down, returns "Schwerin-Wustmark", which begins with this name and a
            ' hyphen. A StartsWith test on "Schwerin" matches both sheets.
            Case 2334
                Return "Schwerin"
            Case 2335
                Return "Langen Brütz"
            Case 2336
                Return "Demen"
            Case 2337
                Return "Dabel"
            Case 2338
                Return "Dobbertin"
            Case 2339
                Return "Krakow am See"
            Case 2340
                Return "Hohen Wangelin"
            Case 2341
                Return "Dahmen"
            Case 2342
                Return "Schwinkendorf"
            Case 2343
                Return "Stavenhagen"
            Case 2344
                Return "Rosenow"
            Case 2345
                Return "Altentreptow"
            Case 2346
                Return "Brunn"
            Case 2347
                Return "Friedland"
            Case 2348
                Return "Heinrichswalde"
            Case 2349
                Return "Ferdinandshof"
            Case 2350
                Return "Torgelow"
            ' 2351 ends the 23xx block. That block runs from 2306 to 2351 without a gap, forty-six
            ' consecutive cases.
            Case 2351
                Return "Rieth"
            Case 2406
                Return "Insel Borkum (Süd)"
            ' 2407 is not listed between 2406 and 2408 and returns "".
            Case 2408
                Return "Greetsiel"
            Case 2409
                Return "Norden"
            Case 2410
                Return "Westerholt"
            Case 2411
                Return "Blomberg"
            Case 2412
                Return "Wittmund"
            Case 2413
                Return "Jever"
            Case 2414
                Return "Wilhelmshaven"
            Case 2415
                Return "Butjadingen West"
            Case 2416
                Return "Butjadingen Ost"
            Case 2417
                Return "Bremerhaven"
            Case 2418
                Return "Kührstedt"
            Case 2419
                Return "Köhlen"
            Case 2420
                Return "Ebersdorf"
            Case 2421
                Return "Oldendorf"
            Case 2422
                Return "Stade Süd"
            Case 2423
                Return "Horneburg"
            Case 2424
                Return "Wedel"
            ' Only this sheet returns a name containing "Hamburg", so a text search for it finds
            ' one sheet. Seven sheets between 3346 and 3547 begin with "Berlin-", and a StartsWith
            ' test on "Berlin" returns all seven.
            Case 2425
                Return "Hamburg"
            Case 2426
                Return "Wandsbek"
            Case 2427
                Return "Reinbek"
            Case 2428
                Return "Schwarzenbek"
            Case 2429
                Return "Elmenhorst"
            Case 2430
                Return "Gudow"
            Case 2431
                Return "Zarrentin"
            Case 2432
                Return "Wittenburg"
            Case 2433
                Return "Dümmer"
            Case 2434
                Return "Schwerin-Wustmark"
            Case 2435
                Return "Crivitz"
            Case 2436
                Return "Frauenmark"
            Case 2437
                Return "Mestlin"
            Case 2438
                Return "Goldberg"
            Case 2439
                Return "Karow"
            Case 2440
                Return "Nossentiner Hütte"
            Case 2441
                Return "Grabowhöfe"
            ' The qualifier in "(Müritz)" is in parentheses here, while 2641 attaches the same
            ' word after a spaced slash. The two sheets carry one shared word in two different
            ' notations.
            Case 2442
                Return "Waren (Müritz)"
            Case 2443
                Return "Möllenhagen"
            Case 2444
                Return "Penzlin"
            Case 2445
                Return "Neubrandenburg"
            Case 2446
                Return "Pragsdorf"
            Case 2447
                Return "Groß Miltzow"
            Case 2448
                Return "Strasburg (Uckermark)"
            Case 2449
                Return "Pasewalk"
            Case 2450
                Return "Viereck"
            Case 2451
                Return "Rothenklempenow"
            ' 2508 starts the 25xx block at column 08, one column east of the 24xx block's first
            ' sheet, 2406.
            Case 2508
                Return "Krummhörn"
            Case 2509
                Return "Hinte"
            Case 2510
                Return "Aurich"
            Case 2511
                Return "Ostgroßefehn"
            Case 2512
                Return "Wiesmoor"
            Case 2513
                Return "Zetel"
            Case 2514
                Return "Varel"
            Case 2515
                Return "Jadebusen"
            Case 2516
                Return "Nordenham"
            Case 2517
                Return "Loxstedt"
            Case 2518
                Return "Beverstedt"
            Case 2519
                Return "Freisdorf"
            Case 2520
                Return "Bremervörde"
            Case 2521
                Return "Kutenholz"
            ' "Bargstedt" is also returned for 1824, so a lookup from name to number finds two
            ' matches.
            Case 2522
                Return "Bargstedt"
            Case 2523
                Return "Harsefeld"
            Case 2524
                Return "Buxtehude"
            Case 2525
                Return "Harburg"
            Case 2526
                Return "Allermöhe"
            Case 2527
                Return "Bergedorf"
            Case 2528
                Return "Geesthacht"
            Case 2529
                Return "Büchen"
            Case 2530
                Return "Schwanheide"
            Case 2531
                Return "Camin"
            Case 2532
                Return "Körchow"
            Case 2533
                Return "Hagenow"
            Case 2534
                Return "Rustow"
            Case 2535
                Return "Wöbbelin"
            Case 2536
                Return "Spornitz"
            Case 2537
                Return "Parchim"
            Case 2538
                Return "Lübz"
            Case 2539
                Return "Plau am See"
            Case 2540
                Return "Malchow"
            Case 2541
                Return "Klink"
            Case 2542
                Return "Federow"
            Case 2543
                Return "Kratzeburg"
            Case 2544
                Return "Hohenzieritz"
            Case 2545
                Return "Burg Stargard"
            Case 2546
                Return "Ballin"
            Case 2547
                Return "Woldegk"
            Case 2548
                Return "Lemmersdorf"
            Case 2549
                Return "Trebenow"
            Case 2550
                Return "Brüssow"
            Case 2551
                Return "Löcknitz"
            ' 2552 reaches column 52, one further east than the blocks above, which ended at 51.
            ' 2452 returns "" while 2552 returns a name.
            Case 2552
                Return "Grambow"
            ' 2609 returns the plain "Emden". The West sheet is 1 lower, the same West-to-plain
            ' step as 2117 and 2118.
            Case 2608
                Return "Emden West"
            Case 2609
                Return "Emden"
            Case 2610
                Return "Moormerland"
            Case 2611
                Return "Hesel"
            Case 2612
                Return "Uplengen"
            Case 2613
                Return "Neuenburg"
            ' "Varel" is also returned for 2514, one block up in the same column.
            Case 2614
                Return "Varel"
            Case 2615
                Return "Jade"
            Case 2616
                Return "Brake (Unterweser)"
            ' This name ends with an abbreviation and a full stop. 4610 returns the bare "Hagen",
            ' so an equality test on "Hagen" matches 4610 only, while a StartsWith test matches
            ' both sheets and also 4611.
            Case 2617
                Return "Hagen in Brem."
            Case 2618
                Return "Hambergen"
            Case 2619
                Return "Vollersode"
            Case 2620
                Return "Gnarrenburg"
            Case 2621
                Return "Selsingen"
            Case 2622
                Return "Heeslingen"
            Case 2623
                Return "Heidenau"
            Case 2624
                Return "Hollenstedt"
            ' The abbreviations here are separated by spaces ("i. d."). Other entries such as 6236
            ' "Eschenbach i.d.OPf." write them without spaces. A search for one spacing does not
            ' match the other.
            Case 2625
                Return "Buchholz i. d. Nordheide"
            Case 2626
                Return "Stelle"
            Case 2627
                Return "Winsen (Luhe)"
            Case 2628
                Return "Artlenburg"
            Case 2629
                Return "Lauenburg"
            Case 2630
                Return "Boizenburg"
            Case 2631
                Return "Brahlstorf"
            Case 2632
                Return "Lübtheen"
            Case 2633
                Return "Redfin"
            Case 2634
                Return "Ludwigslust"
            Case 2635
                Return "Neustadt-Glewe"
            Case 2636
                Return "Karrenzin"
            Case 2637
                Return "Marnitz"
            Case 2638
                Return "Stepenitz"
            Case 2639
                Return "Meyenburg"
            Case 2640
                Return "Fincken"
            ' The slash here has a space on both sides, unlike the unspaced slash in
            ' "Wittstock/Dosse" and "Schwedt/Oder". Splitting on "/" leaves a trailing space on
            ' the first part of this name only.
            Case 2641
                Return "Röbel / Müritz"
            Case 2642
                Return "Rechlin"
            Case 2643
                Return "Roggentin"
            Case 2644
                Return "Neustrelitz"
            Case 2645
                Return "Carpin"
            Case 2646
                Return "Feldberg"
            Case 2647
                Return "Fürstenwerder"
            Case 2648
                Return "Dedelow"
            Case 2649
                Return "Prenzlau"
            Case 2650
                Return "Carmzow"
            Case 2651
                Return "Storkow"
            ' 2652 ends the 26xx block at column 52, like 2552 one block up.
            Case 2652
                Return "Nadrensee"
            Case 2709
                Return "Dollart"
            Case 2710
                Return "Leer (Ostfriesland)"
            Case 2711
                Return "Nortmoor"
            Case 2712
                Return "Apen"
            Case 2713
                Return "Westerstede"
            Case 2714
                Return "Wiefelstede"
            Case 2715
                Return "Rastede"
            Case 2716
                Return "Elsfleth"
            Case 2717
                Return "Schwanewede"
            Case 2718
                Return "Osterholz-Scharmbeck"
            Case 2719
                Return "Worpswede"
            Case 2720
                Return "Tarmstedt"
            Case 2721
                Return "Zeven"
            Case 2722
                Return "Elsdorf"
            Case 2723
                Return "Sittensen"
            Case 2724
                Return "Tostedt"
            Case 2725
                Return "Handeloh"
            Case 2726
                Return "Hanstedt"
            Case 2727
                Return "Salzhausen"
            Case 2728
                Return "Lüneburg"
            Case 2729
                Return "Scharnebeck"
            Case 2730
                Return "Bleckede"
            Case 2731
                Return "Neuhaus (Elbe)"
            Case 2732
                Return "Jessenitz"
            Case 2733
                Return "Tewswoos"
            Case 2734
                Return "Eldena"
            Case 2735
                Return "Grabow"
            Case 2736
                Return "Dallmin"
            Case 2737
                Return "Berge"
            Case 2738
                Return "Putlitz"
            Case 2739
                Return "Gerdshagen"
            Case 2740
                Return "Freyenstein"
            Case 2741
                Return "Wredenhagen"
            Case 2742
                Return "Mirow"
            Case 2743
                Return "Wesenberg"
            ' 2743 returns "Wesenberg", and this neighbour extends it with a hyphen. A StartsWith
            ' test on "Wesenberg" matches both neighbouring sheets.
            Case 2744
                Return "Wesenberg-Ahrensberg"
            Case 2745
                Return "Lychen"
            Case 2746
                Return "Beenz"
            Case 2747
                Return "Boitzenburg"
            Case 2748
                Return "Haßleben"
            Case 2749
                Return "Potzlow"
            Case 2750
                Return "Gramzow"
            Case 2751
                Return "Penkun"
            Case 2752
                Return "Gartz (Oder)"
            Case 2809
                Return "Bunde"
            Case 2810
                Return "Weener"
            Case 2811
                Return "Rhauderfehn"
            Case 2812
                Return "Barßel"
            Case 2813
                Return "Edewecht"
            Case 2814
                Return "Bad Zwischenahn"
            Case 2815
                Return "Oldenburg"
            Case 2816
                Return "Hude (Oldenburg)"
            Case 2817
                Return "Vegesack"
            Case 2818
                Return "Bremen (Nord)"
            Case 2819
                Return "Lilienthal"
            Case 2820
                Return "Ottersberg"
            Case 2821
                Return "Sottrum"
            ' 5024 "Rotenburg a.d. Fulda" shares the leading word but writes its qualifier with
            ' "a.d." instead of a parenthesis. The qualifier format depends on the entry, not on
            ' any rule in the method.
            Case 2822
                Return "Rotenburg (Wümme)"
            Case 2823
                Return "Vahle"
            Case 2824
                Return "Schneverdingen"
            Case 2825
                Return "Behringen"
            Case 2826
                Return "Egestorf"
            Case 2827
                Return "Amelingenhausen"
            Case 2828
                Return "Bienenbüttel"
            Case 2829
                Return "Altenmedingen"
            Case 2830
                Return "Dahlenburg"
            Case 2831
                Return "Göhrde"
            ' The direction comes after a parenthesised qualifier here, and 2932 repeats the
            ' pattern with "Süd". Code that reads the text inside the last parentheses as the
            ' direction would get "Elbe" for both sheets.
            Case 2832
                Return "Dannenberg (Elbe) Nord"
            Case 2833
                Return "Dömitz"
            Case 2834
                Return "Gorlosen"
            Case 2835
                Return "Boberow"
            Case 2836
                Return "Karstädt"
            Case 2837
                Return "Baek"
            Case 2838
                Return "Wolfshagen"
            Case 2839
                Return "Pritzwalk"
            Case 2840
                Return "Wittstock/Dosse"
            Case 2841
                Return "Dossow"
            Case 2842
                Return "Flecken Zechlin"
            Case 2843
                Return "Rheinsberg"
            Case 2844
                Return "Fürstenberg/Havel"
            Case 2845
                Return "Bredereiche"
            Case 2846
                Return "Gandenitz"
            Case 2847
                Return "Templin"
            Case 2848
                Return "Gerswalde"
            Case 2849
                Return "Warnitz"
            Case 2850
                Return "Passow"
            Case 2851
                Return "Groß Pinnow"
            ' 2852 is listed but returns the same empty string as Case Else, so callers get no
            ' name for it and cannot tell it apart from an unlisted number.
            Case 2852
                Return ""
            ' 4106 returns the bare "Rhede". An equality test separates the two sheets, while a
            ' StartsWith test on "Rhede" matches both.
            Case 2909
                Return "Rhede (Ems)"
            Case 2910
                Return "Papenburg"
            Case 2911
                Return "Burlage"
            Case 2912
                Return "Scharrel"
            Case 2913
                Return "Friesoythe"
            Case 2914
                Return "Littel"
            Case 2915
                Return "Wardenburg"
            Case 2916
                Return "Hatten"
            Case 2917
                Return "Delmenhorst"
            Case 2918
                Return "Bremen"
            ' Bremen uses 2818 Nord, 2918 for the plain name and 2919 Ost, the same pattern as
            ' Dresden.
            Case 2919
                Return "Bremen (Ost)"
            Case 2920
                Return "Achim"
            Case 2921
                Return "Ahausen"
            Case 2922
                Return "Kirchwalsede"
            Case 2923
                Return "Bothel"
            Case 2924
                Return "Neuenkirchen"
            Case 2925
                Return "Bispingen"
            ' 3026 returns the plain "Munster", 100 higher. 7041 "Münster" and 4011 "Muenster" are
            ' further, different strings, so an ordinal comparison keeps all four apart.
            Case 2926
                Return "Munster Nord"
            Case 2927
                Return "Wriedel"
            Case 2928
                Return "Ebstorf"
            Case 2929
                Return "Bad Bevensen"
            Case 2930
                Return "Himbergen"
            Case 2931
                Return "Zernien"
            Case 2932
                Return "Dannenberg (Elbe) Süd"
            Case 2933
                Return "Gusborn"
            Case 2934
                Return "Lenzen"
            Case 2935
                Return "Schnackenburg"
            ' 3036 returns the plain "Wittenberge", one block below this Nord sheet. The plain
            ' name sits 100 higher, as with Hannover and Greifswald.
            Case 2936
                Return "Wittenberge Nord"
            Case 2937
                Return "Perleberg"
            Case 2938
                Return "Lindenberg"
            Case 2939
                Return "Vehlow"
            Case 2940
                Return "Blumenthal"
            Case 2941
                Return "Rägelin"
            ' This name has two hyphens, and 3042, one block down, returns "Neuruppin". Splitting
            ' on the first hyphen yields "Neuruppin", which would merge the two sheets.
            Case 2942
                Return "Neuruppin-Gühlen-Glienicke"
            ' 2843 returns the plain "Rheinsberg", 100 lower. Here the plain name is the northern
            ' sheet and the qualified one lies below, the reverse of the Nord pairs such as 2936
            ' and 3036.
            Case 2943
                Return "Rheinsberg Süd"
            Case 2944
                Return "Gränsee"
            Case 2945
                Return "Mildenberg"
            Case 2946
                Return "Hammelspring"
            Case 2947
                Return "Vietmannsdorf"
            Case 2948
                Return "Friedrichswalde"
            Case 2949
                Return "Greiffenberg"
            Case 2950
                Return "Angermünde"
            Case 2951
                Return "Schwedt/Oder"
            ' Like 2852, this listed sheet returns an empty name, indistinguishable from an
            ' unknown number.
            Case 2952
                Return ""
            Case 3009
                Return "Dörpen"
            Case 3010
                Return "Wippingen"
            Case 3011
                Return "Esterwegen"
            Case 3012
                Return "Rastdorf"
            Case 3013
                Return "Markhausen"
            Case 3014
                Return "Garrel"
            Case 3015
                Return "Großenkneten"
            ' 3116 returns the plain "Wildeshausen", 100 higher. The Nord suffix here is in
            ' parentheses, unlike the space-separated " Nord" of 2926.
            Case 3016
                Return "Wildeshausen (Nord)"
            Case 3017
                Return "Harpstedt"
            Case 3018
                Return "Syke"
            Case 3019
                Return "Weyhe"
            Case 3020
                Return "Thedinghausen"
            Case 3021
                Return "Verden (Aller)"
            Case 3022
                Return "Bendingbostel"
            Case 3023
                Return "Visselhövede"
            Case 3024
                Return "Dorfmark"
            Case 3025
                Return "Soltau"
            Case 3026
                Return "Munster"
            Case 3027
                Return "Faßberg"
            Case 3028
                Return "Gerdau"
            Case 3029
                Return "Uelzen"
            Case 3030
                Return "Rosche"
            Case 3031
                Return "Clenze"
            Case 3032
                Return "Lüchow"
            Case 3033
                Return "Woltersdorf"
            Case 3034
                Return "Prezelle"
            Case 3035
                Return "Groß Garz"
            Case 3036
                Return "Wittenberge"
            Case 3037
                Return "Bad Wilsnack"
            Case 3038
                Return "Glöwen"
            Case 3039
                Return "Demerthin"
            Case 3040
                Return "Kyritz"
            Case 3041
                Return "Lögow"
            Case 3042
                Return "Neuruppin"
            Case 3043
                Return "Lindow (Mark)"
            ' 3044 writes its name as one word, while 3045 hyphenates it. The two neighbours share
            ' no common prefix, so a StartsWith test cannot pair them.
            Case 3044
                Return "Großmutz"
            Case 3045
                Return "Klein-Mutz"
            Case 3046
                Return "Zehdenick"
            Case 3047
                Return "Groß Schönebeck"
            Case 3048
                Return "Joachimsthal"
            Case 3049
                Return "Chorin"
            Case 3050
                Return "Lunow"
            ' 3051 ends the 30xx block at column 51. 3052 returns "", although 2952 and 3252 have
            ' Cases.
            Case 3051
                Return "Czachow"
            Case 3108
                Return "Rütenbrock"
            Case 3109
                Return "Lathen"
            Case 3110
                Return "Wahn"
            Case 3111
                Return "Sögel"
            Case 3112
                Return "Werlte"
            Case 3113
                Return "Molbergen"
            Case 3114
                Return "Cloppenburg"
            Case 3115
                Return "Visbek"
            Case 3116
                Return "Wildeshausen"
            Case 3117
                Return "Twistringen"
            Case 3118
                Return "Bassum"
            Case 3119
                Return "Vilsen"
            Case 3120
                Return "Hoya"
            Case 3121
                Return "Dörverden"
            Case 3122
                Return "Häuslingen"
            Case 3123
                Return "Walsrode"
            Case 3124
                Return "Fallingborstel"
            ' "Bergen" appears alone only here. 1546 "Bergen auf Rügen" and 3131 "Bergen (Dumme)"
            ' begin with the same word, so a StartsWith test on "Bergen" matches all three sheets.
            Case 3125
                Return "Bergen"
            Case 3126
                Return "Hermannsburg"
            Case 3127
                Return "Unterlüß"
            Case 3128
                Return "Suderburg"
            Case 3129
                Return "Wieren"
            Case 3130
                Return "Bodenteich"
            Case 3131
                Return "Bergen (Dumme)"
            Case 3132
                Return "Salzwedel"
            Case 3133
                Return "Pretzier"
            Case 3134
                Return "Arendsee (Altmark)"
            Case 3135
                Return "Leppin"
            Case 3136
                Return "Seehausen (Altmark)"
            Case 3137
                Return "Werben"
            Case 3138
                Return "Havelberg"
            Case 3139
                Return "Breddin"
            Case 3140
                Return "Neustadt (Dosse)"
            Case 3141
                Return "Wildberg"
            Case 3142
                Return "Fehrbellin"
            Case 3143
                Return "Wustrau-Altfriesack"
            Case 3144
                Return "Löwenberg"
            Case 3145
                Return "Nassenheide"
            Case 3146
                Return "Liebenwalde"
            Case 3147
                Return "Zerpenschleuse"
            Case 3148
                Return "Eberswalde"
            ' Three sheets begin with "Falkenberg": this one with a slash, 4445 with "(Elster)",
            ' and 6139 with no qualifier. Each needs its own rule if a caller wants the bare place
            ' name.
            Case 3149
                Return "Falkenberg/Mark"
            Case 3150
                Return "Oderberg"
            Case 3151
                Return "Cedynia"
            Case 3208
                Return "Hebelermeer"
            Case 3209
                Return "Haren"
            Case 3210
                Return "Klein Berßen"
            Case 3211
                Return "Lähden"
            Case 3212
                Return "Löningen"
            ' 4508 returns the bare "Essen". An equality test separates the two; a StartsWith test
            ' on "Essen" matches both.
            Case 3213
                Return "Essen (Oldenburg)"
            Case 3214
                Return "Vestrup"
            Case 3215
                Return "Vechta"
            Case 3216
                Return "Goldenstedt"
            Case 3217
                Return "Barnstorf"
            Case 3218
                Return "Schwaförden"
            Case 3219
                Return "Affinghausen"
            Case 3220
                Return "Bücken"
            Case 3221
                Return "Eystrup"
            Case 3222
                Return "Rethem (Aller)"
            Case 3223
                Return "Hodenhagen"
            Case 3224
                Return "Westenholz"
            Case 3225
                Return "Offen"
            Case 3226
                Return "Sülze"
            Case 3227
                Return "Eschede"
            Case 3228
                Return "Sparkensehl"
            Case 3229
                Return "Hankensbüttel"
            Case 3230
                Return "Wittingen"
            Case 3231
                Return "Diesdorf"
            Case 3232
                Return "Beetzendorf"
            ' Three names begin with "Flecken": 2842, 3233 and 3632. An alphabetical sort by name
            ' groups them together under F rather than under the place word that follows.
            Case 3233
                Return "Flecken Apenburg"
            Case 3234
                Return "Fleetmark"
            Case 3235
                Return "Meßdorf"
            Case 3236
                Return "Osterburg (Altmark)"
            Case 3237
                Return "Goldbeck"
            Case 3238
                Return "Sandau"
            Case 3239
                Return "Warnau"
            Case 3240
                Return "Rhinow"
            Case 3241
                Return "Friesack"
            Case 3242
                Return "Königshorst"
            Case 3243
                Return "Linum"
            Case 3244
                Return "Kremmen"
            Case 3245
                Return "Oranienburg"
            Case 3246
                Return "Wandlitz"
            Case 3247
                Return "Biesenthal"
            ' "Malchow" is also returned for 2540.
            Case 3248
                Return "Malchow"
            Case 3249
                Return "Heckelberg"
            Case 3250
                Return "Bad Freienwalde"
            Case 3251
                Return "Neulewin"
            ' 3252 ends the 32xx block, and the 33xx block starts two columns further west at
            ' 3306. 3306 and 3307 return names while 3206 and 3207 return "".
            Case 3252
                Return "Ortwig"
            Case 3306
                Return "Laar"
            Case 3307
                Return "Emlichheim"
            Case 3308
                Return "Twist"
            Case 3309
                Return "Meppen"
            Case 3310
                Return "Haselünne"
            Case 3311
                Return "Herzlake"
            ' "Berge" is also returned for 2737.
            Case 3312
                Return "Berge"
            Case 3313
                Return "Quakenbrück"
            Case 3314
                Return "Dinklage"
            Case 3315
                Return "Lohne (Oldenburg)"
            Case 3316
                Return "Diepholz"
            Case 3317
                Return "Barver"
            Case 3318
                Return "Sulingen"
            Case 3319
                Return "Siedenburg"
            Case 3320
                Return "Liebenau"
            Case 3321
                Return "Nienburg (Weser)"
            Case 3322
                Return "Steimbke"
            Case 3323
                Return "Schwarmstedt"
            Case 3324
                Return "Lindwedel"
            Case 3325
                Return "Winsen (Aller)"
            Case 3326
                Return "Celle"
            Case 3327
                Return "Lachendorf"
            Case 3328
                Return "Groß Oesingen"
            Case 3329
                Return "Wahrenholz"
            Case 3330
                Return "Knesebeck"
            Case 3331
                Return "Brome"
            ' West and Ost halves of a place sit in neighbouring columns of one block, so
            ' their numbers differ by 1. "Klötze West" is 3332 and "Klötze Ost" is 3333, just
            ' as Kassel West and Ost are 4622 and 4623.
            Case 3332
                Return "Klötze West"
            Case 3333
                Return "Klötze Ost"
            Case 3334
                Return "Kalbe (Milde)"
            Case 3335
                Return "Bismark (Altmark)"
            Case 3336
                Return "Groß Schwechten"
            Case 3337
                Return "Stendal"
            Case 3338
                Return "Arneburg"
            Case 3339
                Return "Schollene"
            Case 3340
                Return "Rathenow"
            Case 3341
                Return "Nennhausen"
            Case 3342
                Return "Paulinenaue"
            Case 3343
                Return "Nauen"
            Case 3344
                Return "Bötzow"
            Case 3345
                Return "Hennigsdorf"
            ' This is the first of the seven names that start with "Berlin-": 3346, 3445, 3446,
            ' 3447, 3545, 3546 and 3547. Taking the text after the hyphen gives the part that
            ' differs between them.
            Case 3346
                Return "Berlin-Buchholz"
            Case 3347
                Return "Bernau"
            Case 3348
                Return "Werneuchen"
            Case 3349
                Return "Prötzel"
            Case 3350
                Return "Reichenow"
            Case 3351
                Return "Neutrebbin"
            Case 3352
                Return "Letschin"
            ' 3353 ends the 33xx block at column 53, the first block to reach that far east.
            Case 3353
                Return "Genschmar"
            Case 3406
                Return "Itterbeck"
            ' 3507 returns "Neuenhaus Süd". Together they form a Nord/Süd pair with no plain
            ' "Neuenhaus" sheet, so stripping the direction maps two numbers to one name.
            Case 3407
                Return "Neuenhaus Nord"
            Case 3408
                Return "Wietmarschen"
            Case 3409
                Return "Lingen (Ems)"
            Case 3410
                Return "Lingen (Ems) Ost"
            Case 3411
                Return "Lengerich"
            Case 3412
                Return "Fürstenau"
            Case 3413
                Return "Bersenbrück"
            Case 3414
                Return "Holdorf"
            Case 3415
                Return "Damme"
            Case 3416
                Return "Lembruch"
            Case 3417
                Return "Wagenfeld"
            Case 3418
                Return "Bahrenborstel"
            ' 3519 returns "Uchte Süd", 100 higher. As with Neuenhaus, no sheet carries the plain
            ' name.
            Case 3419
                Return "Uchte Nord"
            Case 3420
                Return "Stolzenau"
            ' "Husum" is also returned for 1520.
            Case 3421
                Return "Husum"
            Case 3422
                Return "Neustadt am Rübenberge"
            Case 3423
                Return "Otternhagen"
            Case 3424
                Return "Wedemark"
            Case 3425
                Return "Wettmar"
            Case 3426
                Return "Wathlingen"
            Case 3427
                Return "Wienhausen"
            Case 3428
                Return "Müden (Aller)"
            Case 3429
                Return "Wesendorf"
            Case 3430
                Return "Ehra-Lessien"
            Case 3431
                Return "Parsau"
            Case 3432
                Return "Kunrau"
            Case 3433
                Return "Solpke"
            Case 3434
                Return "Gardelegen"
            Case 3435
                Return "Uchtspringe"
            Case 3436
                Return "Lüderitz"
            Case 3437
                Return "Tangermünde"
            Case 3438
                Return "Jerichow"
            Case 3439
                Return "Milow"
            Case 3440
                Return "Premnitz"
            Case 3441
                Return "Garlitz"
            Case 3442
                Return "Tremmen"
            Case 3443
                Return "Wustermark"
            Case 3444
                Return "Falkensee"
            Case 3445
                Return "Berlin-Spandau"
            Case 3446
                Return "Berlin-Mitte"
            Case 3447
                Return "Berlin-Marzahn"
            Case 3448
                Return "Altlandsberg"
            Case 3449
                Return "Strausberg"
            Case 3450
                Return "Müncheberg"
            ' "Neubrandenburg" is also returned for 2445.
            Case 3451
                Return "Neubrandenburg"
            Case 3452
                Return "Selow"
            Case 3453
                Return "Küstrin-Kietz"
            Case 3506
                Return "Getelomoor"
            Case 3507
                Return "Neuenhaus Süd"
            Case 3508
                Return "Nordhorn"
            ' Lingen (Ems) has 3409, 3410 Ost and 3509 Süd. The Süd sheet is 100 above the
            ' plain one, and the Ost sheet is 1 above it.
            Case 3509
                Return "Lingen (Ems) Süd"
            Case 3510
                Return "Lünne"
            Case 3511
                Return "Freren"
            Case 3512
                Return "Voltlage"
            Case 3513
                Return "Bramsche"
            Case 3514
                Return "Vörden"
            Case 3515
                Return "Hunteburg"
            ' Umlauts are written as two letters here and in 3617 and 3712, and 3616 writes ss.
            ' Neighbours such as 3519 "Uchte Süd" use ü directly. A search for one spelling misses
            ' the other.
            Case 3516
                Return "Lemfoerde"
            Case 3517
                Return "Rahden"
            Case 3518
                Return "Diepenau"
            Case 3519
                Return "Uchte Süd"
            Case 3520
                Return "Loccum"
            Case 3521
                Return "Rehburg"
            Case 3522
                Return "Wunstorf"
            Case 3523
                Return "Garbsen"
            ' 3624 returns "Hannover", 100 higher. The same Nord-to-plain step appears in 1846 to
            ' 1946 and 2936 to 3036.
            Case 3524
                Return "Hannover Nord"
            Case 3525
                Return "Großburgwedel"
            Case 3526
                Return "Burgdorf"
            Case 3527
                Return "Uetze"
            Case 3528
                Return "Meinersen"
            Case 3529
                Return "Gifhorn"
            ' 3630 returns "Wolfsburg Süd", 100 higher. For a Süd sheet the plain name lies one
            ' block up.
            Case 3530
                Return "Wolfsburg"
            Case 3531
                Return "Oebisfelde"
            Case 3532
                Return "Rätzlingen"
            Case 3533
                Return "Mieste"
            Case 3534
                Return "Letzlingen"
            Case 3535
                Return "Dolle"
            Case 3536
                Return "Tangerhütte"
            Case 3537
                Return "Grieben"
            Case 3538
                Return "Genthin"
            Case 3539
                Return "Schlangenthin"
            Case 3540
                Return "Pritzerbe"
            ' 3641 returns this name followed by a further word. A StartsWith test on the full
            ' text of 3541 therefore matches both sheets.
            Case 3541
                Return "Brandenburg an der Havel"
            Case 3542
                Return "Groß Kreutz"
            Case 3543
                Return "Ketzin"
            ' The direction here is the single letter "N". 3644, 100 higher, returns "Potsdam". A
            ' test that looks for the word "Nord" does not treat this sheet as a northern one.
            Case 3544
                Return "Potsdam N"
            Case 3545
                Return "Berlin-Zehlendorf"
            Case 3546
                Return "Berlin-Neukölln"
            Case 3547
                Return "Berlin-Köpenick"
            Case 3548
                Return "Rüdersdorf"
            Case 3549
                Return "Herzfelde"
            Case 3550
                Return "Beerfelde"
            Case 3551
                Return "Heinersdorf"
            Case 3552
                Return "Alt-Zeschdorf"
            Case 3553
                Return "Lebus"
            Case 3608
                Return "Bad Bentheim"
            Case 3609
                Return "Schüttorf"
            Case 3610
                Return "Salzbergen"
            Case 3611
                Return "Hopsten"
            Case 3612
                Return "Mettingen"
            Case 3613
                Return "Westerkappeln"
            Case 3614
                Return "Wallenhorst"
            Case 3615
                Return "Bohmte"
            Case 3616
                Return "Preussisch Oldendorf"
            Case 3617
                Return "Luebbecke"
            Case 3618
                Return "Hille"
            Case 3619
                Return "Petershagen"
            Case 3620
                Return "Niederwöhren"
            Case 3621
                Return "Stadthagen"
            Case 3622
                Return "Barsinghausen"
            Case 3623
                Return "Gehrden"
            Case 3624
                Return "Hannover"
            Case 3625
                Return "Lehrte"
            Case 3626
                Return "Hämelerwald"
            Case 3627
                Return "Peine"
            Case 3628
                Return "Wendeburg"
            ' Braunschweig has three sheets: 3629 Nord, 3728 West and 3729 plain. The Nord sheet
            ' is 100 below the plain one and the West sheet is 1 below it.
            Case 3629
                Return "Braunschweig Nord"
            Case 3630
                Return "Wolfsburg Süd"
            Case 3631
                Return "Groß Twülpstedt"
            Case 3632
                Return "Flecken Weferlingen"
            Case 3633
                Return "Calvörde"
            Case 3634
                Return "Bülstringen"
            Case 3635
                Return "Coblitz"
            Case 3636
                Return "Rogätz"
            Case 3637
                Return "Parey"
            Case 3638
                Return "Parchen"
            ' "Karow" is also returned for 2439.
            Case 3639
                Return "Karow"
            Case 3640
                Return "Wusterwitz"
            Case 3641
                Return "Brandenburg an der Havel Göttin"
            Case 3642
                Return "Lehnin"
            Case 3643
                Return "Werder (Havel)"
            Case 3644
                Return "Potsdam"
            Case 3645
                Return "Großbeeren"
            Case 3646
                Return "Blankenfelde"
            Case 3647
                Return "Zeuthen"
            Case 3648
                Return "Wernsdorf"
            Case 3649
                Return "Spreenhagen"
            Case 3650
                Return "Fürstenwalde/Spree"
            Case 3651
                Return "Briesen (Mark)"
            Case 3652
                Return "Jacobsdorf"
            ' 5817 and 5818 also begin with "Frankfurt" but use "a.M." and a direction, while this
            ' one uses "(Oder)". A StartsWith test on "Frankfurt" matches all three.
            Case 3653
                Return "Frankfurt (Oder)"
            ' 3924 returns "Gronau (Leine)". The two differ only inside the parentheses, so
            ' removing bracketed qualifiers turns both into "Gronau".
            Case 3708
                Return "Gronau (Westfalen)"
            Case 3709
                Return "Ochtrup"
            Case 3710
                Return "Rheine"
            Case 3711
                Return "Hoerstel"
            Case 3712
                Return "Ibbenbueren"
            Case 3713
                Return "Hasbergen"
            Case 3714
                Return "Osnabrück"
            Case 3715
                Return "Bissendorf"
            Case 3716
                Return "Melle"
            Case 3717
                Return "Kirchlengern"
            Case 3718
                Return "Bad Oeynhausen"
            Case 3719
                Return "Minden"
            Case 3720
                Return "Bückeburg"
            Case 3721
                Return "Auetal"
            Case 3722
                Return "Lauenau"
            Case 3723
                Return "Springe"
            Case 3724
                Return "Pattensen"
            Case 3725
                Return "Sarstedt"
            Case 3726
                Return "Hohenhameln"
            Case 3727
                Return "Ilsede"
            Case 3728
                Return "Braunschweig West"
            Case 3729
                Return "Braunschweig"
            Case 3730
                Return "Königslutter am Elm"
            Case 3731
                Return "Süpplingen"
            Case 3732
                Return "Helmstedt"
            Case 3733
                Return "Erxleben"
            Case 3734
                Return "Haldensleben"
            Case 3735
                Return "Wolmirstedt"
            Case 3736
                Return "Zielitz"
            ' "Burg" is also returned for 1533.
            Case 3737
                Return "Burg"
            Case 3738
                Return "Theeßen"
            Case 3739
                Return "Ziesar"
            Case 3740
                Return "Wollin"
            Case 3741
                Return "Golzow"
            Case 3742
                Return "Damelang Freienthal"
            Case 3743
                Return "Beelitz"
            Case 3744
                Return "Wildenbruch"
            Case 3745
                Return "Trebbin"
            Case 3746
                Return "Zossen"
            Case 3747
                Return "Königs Wusterhausen"
            Case 3748
                Return "Friedersdorf"
            ' "Storkow" is also returned for 2651.
            Case 3749
                Return "Storkow"
            Case 3750
                Return "Bad Saarow-Pieskow"
            Case 3751
                Return "Groß Rietz"
            Case 3752
                Return "Müllrose"
            Case 3753
                Return "Brieskow-Finkenheerd"
            ' 3754 reaches column 54, the farthest east of any block so far. 3654 returns "" while
            ' 3754 returns a name.
            Case 3754
                Return "Aurith"
            ' 3806 opens the 38xx block but returns an empty name, the same result as an
            ' unlisted number.
            Case 3806
                Return ""
            ' 3807 is the first 38xx number with a name. 3806 has its own Case but returns "", as
            ' the comment above it notes.
            Case 3807
                Return "Alstaette"
            Case 3808
                Return "Heek"
            Case 3809
                Return "Metelen"
            Case 3810
                Return "Steinfurt"
            Case 3811
                Return "Emsdetten"
            Case 3812
                Return "Ladbergen"
            ' "Lengerich" is also returned for 3411.
            Case 3813
                Return "Lengerich"
            Case 3814
                Return "Bad Iburg"
            Case 3815
                Return "Dissen am Teutoburger Wald"
            Case 3816
                Return "Spenge"
            Case 3817
                Return "Buende"
            Case 3818
                Return "Herford"
            Case 3819
                Return "Vlotho"
            Case 3820
                Return "Rinteln"
            Case 3821
                Return "Hessisch Oldendorf"
            Case 3822
                Return "Hameln"
            Case 3823
                Return "Coppenbrügge"
            Case 3824
                Return "Elze"
            Case 3825
                Return "Hildesheim"
            Case 3826
                Return "Schellerten"
            ' 3827 and 3828 are a West/Ost pair 1 apart with no plain "Lebenstedt" sheet.
            Case 3827
                Return "Lebenstedt West"
            Case 3828
                Return "Lebenstedt Ost"
            Case 3829
                Return "Wolfenbüttel"
            Case 3830
                Return "Schöppenstedt"
            Case 3831
                Return "Schöningen"
            Case 3832
                Return "Wefensleben"
            Case 3833
                Return "Seehausen"
            Case 3834
                Return "Groß Rodensleben"
            Case 3835
                Return "Magdeburg Nord"
            Case 3836
                Return "Biederitz"
            Case 3837
                Return "Möckern"
            Case 3838
                Return "Loburg"
            Case 3839
                Return "Reppinichen"
            Case 3840
                Return "Görzke"
            Case 3841
                Return "Belzig"
            Case 3842
                Return "Brück"
            Case 3843
                Return "Wittbrietzen"
            Case 3844
                Return "Hennickendorf"
            ' "Woltersdorf" is also returned for 3033.
            Case 3845
                Return "Woltersdorf"
            Case 3846
                Return "Wünsdorf"
            Case 3847
                Return "Teupitz"
            Case 3848
                Return "Märkisch-Buchholz"
            Case 3849
                Return "Alt-Schadow"
            Case 3850
                Return "Kossenblatt"
            Case 3851
                Return "Beeskow"
            Case 3852
                Return "Grunow"
            ' 3854 returns "Eisenhüttenstadt Ost". The Ost sheet is 1 higher, the column to the
            ' east, as with Klötze.
            Case 3853
                Return "Eisenhüttenstadt"
            Case 3854
                Return "Eisenhüttenstadt Ost"
            Case 3906
                Return "Vreden"
            Case 3907
                Return "Ottenstein"
            Case 3908
                Return "Ahaus"
            Case 3909
                Return "Horstmar"
            Case 3910
                Return "Altenberge"
            Case 3911
                Return "Greven"
            Case 3912
                Return "Westbevern"
            Case 3913
                Return "Ostbevern"
            Case 3914
                Return "Versmold"
            Case 3915
                Return "Bockhorst"
            Case 3916
                Return "Halle (Westfalen)"
            Case 3917
                Return "Bielefeld"
            Case 3918
                Return "Bad Salzuflen"
            Case 3919
                Return "Lemgo"
            Case 3920
                Return "Extertal"
            Case 3921
                Return "Aerzen"
            ' 3822 returns "Hameln", 100 lower. The Süd sheet sits one block below the plain one.
            Case 3922
                Return "Hameln Süd"
            Case 3923
                Return "Salzhemmendorf"
            Case 3924
                Return "Gronau (Leine)"
            Case 3925
                Return "Sibbesse"
            Case 3926
                Return "Bad Salzdetfurth"
            Case 3927
                Return "Ringelheim"
            Case 3928
                Return "Salzgitter-Bad"
            Case 3929
                Return "Schladen"
            Case 3930
                Return "Hessen"
            Case 3931
                Return "Jerxheim"
            Case 3932
                Return "Ausleben"
            Case 3933
                Return "Oschersleben"
            Case 3934
                Return "Wanzleben"
            Case 3935
                Return "Magdeburg Süd"
            Case 3936
                Return "Schönbeck (Elbe)"
            Case 3937
                Return "Leitzkau"
            ' 8424 returns "Lindau (Bodensee)". Removing parenthesised qualifiers gives "Lindau"
            ' for both sheets.
            Case 3938
                Return "Lindau"
            Case 3939
                Return "Nedlitz"
            Case 3940
                Return "Medewitz"
            Case 3941
                Return "Rädigke"
            Case 3942
                Return "Niemegk"
            Case 3943
                Return "Treuenbrietzen"
            Case 3944
                Return "Kloster Zinna"
            Case 3945
                Return "Luckenwalde"
            Case 3946
                Return "Paplitz"
            Case 3947
                Return "Baruth (Mark)"
            Case 3948
                Return "Oderin"
            Case 3949
                Return "Schlepzig"
            Case 3950
                Return "Groß Leuthen"
            Case 3951
                Return "Trebatsch"
            Case 3952
                Return "Groß Muckrow"
            Case 3953
                Return "Neuzelle"
            Case 3954
                Return "Wellmitz"
            Case 4006
                Return "Oeding"
            Case 4007
                Return "Stadtlohn"
            Case 4008
                Return "Gescher"
            Case 4009
                Return "Coesfeld"
            Case 4010
                Return "Nottuln"
            ' Entries in this part of the table often write umlauts as ae, oe or ue
            ' ("Muenster", "Guetersloh", "Duesseldorf", "Koeln"), while most others use ä, ö,
            ' ü directly. A search or comparison by name that expects one spelling will not
            ' match the other.
            Case 4011
                Return "Muenster"
            Case 4012
                Return "Telgte"
            Case 4013
                Return "Warendorf"
            Case 4014
                Return "Sassenberg"
            Case 4015
                Return "Harsewinkel"
            Case 4016
                Return "Guetersloh"
            Case 4017
                Return "Brackwede"
            Case 4018
                Return "Lage"
            Case 4019
                Return "Detmold"
            ' "Blomberg" is also returned for 2411.
            Case 4020
                Return "Blomberg"
            Case 4021
                Return "Bad Pyrmont"
            ' "Ottenstein" is also returned for 3907.
            Case 4022
                Return "Ottenstein"
            Case 4023
                Return "Eschershausen"
            Case 4024
                Return "Alfeld (Leine)"
            Case 4025
                Return "Freden (Leine)"
            Case 4026
                Return "Lamspringe"
            Case 4027
                Return "Lutter am Barenberge"
            Case 4028
                Return "Goslar"
            Case 4029
                Return "Vienenburg"
            Case 4030
                Return "Osterwieck"
            Case 4031
                Return "Dingelstedt (Am Huy)"
            Case 4032
                Return "Schwanebeck"
            Case 4033
                Return "Grönningen"
            Case 4034
                Return "Egeln"
            Case 4035
                Return "Atzendorf"
            Case 4036
                Return "Calbe (Saale)"
            Case 4037
                Return "Barby (Elbe)"
            Case 4038
                Return "Zerbst"
            Case 4039
                Return "Thießen"
            Case 4040
                Return "Jeber Bergfrieden"
            Case 4041
                Return "Straach"
            Case 4042
                Return "Zahna"
            Case 4043
                Return "Blönsdorf"
            Case 4044
                Return "Jüterbog"
            Case 4045
                Return "Markendorf"
            Case 4046
                Return "Petkus"
            Case 4047
                Return "Golßen"
            Case 4048
                Return "Schönwalde"
            ' 4149 returns "Lübbenau/Spreewald". A StartsWith test on "Lübben" matches both, since
            ' "Lübbenau" begins with the same letters.
            Case 4049
                Return "Lübben/Spreewald"
            Case 4050
                Return "Straupitz"
            Case 4051
                Return "Lieberose"
            Case 4052
                Return "Jamitz"
            Case 4053
                Return "Pinnow"
            Case 4054
                Return "Guben"
            ' 4102 starts the 41xx block at column 02, four columns west of where the 40xx block
            ' started (4006).
            Case 4102
                Return "Elten"
            Case 4103
                Return "Emmerich"
            Case 4104
                Return "Isselburg"
            Case 4105
                Return "Bocholt"
            Case 4106
                Return "Rhede"
            Case 4107
                Return "Borken"
            Case 4108
                Return "Reken"
            Case 4109
                Return "Duelmen"
            Case 4110
                Return "Senden"
            Case 4111
                Return "Ottmarsbocholt"
            Case 4112
                Return "Sendenhorst"
            Case 4113
                Return "Enniger"
            Case 4114
                Return "Oelde"
            Case 4115
                Return "Rheda-Wiedenbrueck"
            Case 4116
                Return "Rietberg"
            Case 4117
                Return "Verl"
            ' This name starts with an article, so an alphabetical sort puts it under D rather
            ' than under the word that follows.
            Case 4118
                Return "Die Senne"
            Case 4119
                Return "Horn-Bad Meinberg"
            Case 4120
                Return "Steinheim"
            Case 4121
                Return "Schieder-Schwalenberg"
            Case 4122
                Return "Holzminden"
            Case 4123
                Return "Stadtoldendorf"
            Case 4124
                Return "Dassel"
            Case 4125
                Return "Einbeck"
            Case 4126
                Return "Bad Gandersheim"
            Case 4127
                Return "Seesen"
            Case 4128
                Return "Clausthal-Zellerfeld"
            Case 4129
                Return "Bad Harzburg"
            Case 4130
                Return "Wernigerode"
            Case 4131
                Return "Derenburg"
            Case 4132
                Return "Halberstadt"
            Case 4133
                Return "Wegeleben"
            Case 4134
                Return "Cochstedt"
            Case 4135
                Return "Straßfurt"
            Case 4136
                Return "Nienburg (Saale)"
            Case 4137
                Return "Wulfen"
            Case 4138
                Return "Aken (Elbe)"
            Case 4139
                Return "Dessau"
            Case 4140
                Return "Coswig (Anhalt)"
            ' 4435 "Lutherstadt Eisleben" begins with the same word. An alphabetical sort groups
            ' the two under L.
            Case 4141
                Return "Lutherstadt Wittenberg"
            Case 4142
                Return "Elster (Elbe)"
            Case 4143
                Return "Seyda"
            Case 4144
                Return "Linda (Elster)"
            ' "Schönwalde" is also returned for 4048.
            Case 4145
                Return "Schönwalde"
            ' "Dahme" is also returned for 1732.
            Case 4146
                Return "Dahme"
            Case 4147
                Return "Uckro"
            Case 4148
                Return "Luckau"
            Case 4149
                Return "Lübbenau/Spreewald"
            Case 4150
                Return "Burg Spreewald"
            ' "Werben" is also returned for 3137.
            Case 4151
                Return "Werben"
            Case 4152
                Return "Peitz"
            Case 4153
                Return "Groß Gastrose"
            Case 4202
                Return "Kleve"
            Case 4203
                Return "Kalkar"
            Case 4204
                Return "Rees"
            Case 4205
                Return "Hamminkeln"
            Case 4206
                Return "Bruenen"
            Case 4207
                Return "Raesfeld"
            ' "Wulfen" is also returned for 4137.
            Case 4208
                Return "Wulfen"
            Case 4209
                Return "Haltern"
            Case 4210
                Return "Luedinghausen"
            Case 4211
                Return "Ascheberg"
            Case 4212
                Return "Drensteinfurt"
            Case 4213
                Return "Ahlen"
            Case 4214
                Return "Beckum"
            Case 4215
                Return "Wadersloh"
            Case 4216
                Return "Mastholte"
            Case 4217
                Return "Delbrueck"
            Case 4218
                Return "Paderborn"
            Case 4219
                Return "Altenbeken"
            Case 4220
                Return "Bad Driburg"
            Case 4221
                Return "Brakel"
            Case 4222
                Return "Höxter"
            Case 4223
                Return "Neuhaus im Solling"
            ' "Lauenburg" is also returned for 2629.
            Case 4224
                Return "Lauenburg"
            ' 4225 and 4226 are a West/Ost pair 1 apart with no plain "Northeim" sheet.
            Case 4225
                Return "Northeim West"
            Case 4226
                Return "Northeim Ost"
            Case 4227
                Return "Osterrode am Harz"
            Case 4228
                Return "Riefensbeek"
            Case 4229
                Return "Braunlage"
            Case 4230
                Return "Elbingerode (Harz)"
            Case 4231
                Return "Blankenburg (Harz)"
            Case 4232
                Return "Quedlinburg"
            Case 4233
                Return "Ballstedt"
            Case 4234
                Return "Aschersleben"
            Case 4235
                Return "Güsten"
            Case 4236
                Return "Bernburg (Saale)"
            Case 4237
                Return "Köthen (Anhalt)"
            Case 4238
                Return "Osterninburg"
            Case 4239
                Return "Raguhn"
            Case 4240
                Return "Gräfenhainichen"
            Case 4241
                Return "Kemberg"
            Case 4242
                Return "Pretzsch (Elbe)"
            Case 4243
                Return "Jessen (Elster)"
            Case 4244
                Return "Annaburg"
            Case 4245
                Return "Kolochau"
            Case 4246
                Return "Schlieben"
            Case 4247
                Return "Walddrehna"
            Case 4248
                Return "Crinitz"
            Case 4249
                Return "Calau"
            Case 4250
                Return "Vetschau"
            ' 4251 and 4252 are a West/Ost pair with no plain "Cottbus" sheet.
            Case 4251
                Return "Cottbus West"
            Case 4252
                Return "Cottbus Ost"
            ' 4354 returns this name followed by further words. A StartsWith test on "Forst
            ' Lausitz" matches both sheets.
            Case 4253
                Return "Forst Lausitz"
            Case 4302
                Return "Goch"
            Case 4303
                Return "Uedem"
            Case 4304
                Return "Xanten"
            Case 4305
                Return "Wesel"
            Case 4306
                Return "Huenxe"
            Case 4307
                Return "Dorsten"
            Case 4308
                Return "Marl"
            Case 4309
                Return "Recklinghausen"
            Case 4310
                Return "Datteln"
            Case 4311
                Return "Luenen"
            Case 4312
                Return "Hamm"
            Case 4313
                Return "Welver"
            Case 4314
                Return "Lippetal"
            Case 4315
                Return "Benninghausen"
            Case 4316
                Return "Lippstadt"
            Case 4317
                Return "Geseke"
            Case 4318
                Return "Borchen"
            Case 4319
                Return "Lichtenau"
            Case 4320
                Return "Willebadessen"
            Case 4321
                Return "Borgholz"
            Case 4322
                Return "Bad Karlshafen"
            Case 4323
                Return "Uslar"
            Case 4324
                Return "Hardegsen"
            Case 4325
                Return "Nörten-Hardenberg"
            Case 4326
                Return "Katlenburg-Lindau"
            Case 4327
                Return "Gieboldehausen"
            Case 4328
                Return "Bad Lauterberg im Harz"
            Case 4329
                Return "Zorge"
            ' The qualifier "Harz" follows here after a plain space. 4227 writes "am Harz" and
            ' 4230 writes "(Harz)", so the same word appears in three notations.
            Case 4330
                Return "Benneckenstein Harz"
            Case 4331
                Return "Hasselfelde"
            Case 4332
                Return "Harzgerode"
            Case 4333
                Return "Königerode"
            Case 4334
                Return "Großörner"
            Case 4335
                Return "Hettstedt"
            Case 4336
                Return "Könnern"
            Case 4337
                Return "Gröbzig"
            Case 4338
                Return "Zörbig"
            Case 4339
                Return "Bitterfeld West"
            Case 4340
                Return "Bitterfeld Ost"
            Case 4341
                Return "Söllichau"
            Case 4342
                Return "Bad Schmiedeberg"
            Case 4343
                Return "Dommitzsch"
            Case 4344
                Return "Züllsdorf"
            ' "Elster" follows after a space here, while 4144 puts it in parentheses. Removing
            ' bracketed qualifiers cleans the one name but not the other.
            Case 4345
                Return "Herzberg Elster"
            Case 4346
                Return "Schilda"
            Case 4347
                Return "Doberflug-Kirchhain"
            Case 4348
                Return "Finsterwalde"
            Case 4349
                Return "Göllnitz"
            Case 4350
                Return "Altdöbern"
            Case 4351
                Return "Drebkau"
            Case 4352
                Return "Sellessen"
            Case 4353
                Return "Döbern"
            ' 4354 ends the 43xx block at column 54.
            Case 4354
                Return "Forst Lausitz Gr. Bademeusel"
            Case 4403
                Return "Geldern"
            Case 4404
                Return "Issum"
            Case 4405
                Return "Rheinberg"
            Case 4406
                Return "Dinslaken"
            Case 4407
                Return "Bottrop"
            Case 4408
                Return "Gelsenkirchen"
            Case 4409
                Return "Herne"
            Case 4410
                Return "Dortmund"
            Case 4411
                Return "Kamen"
            Case 4412
                Return "Unna"
            Case 4413
                Return "Werl"
            Case 4414
                Return "Soest"
            Case 4415
                Return "Anroechte"
            Case 4416
                Return "Effeln"
            Case 4417
                Return "Bueren"
            Case 4418
                Return "Wuennenberg"
            Case 4419
                Return "Kleinenberg"
            Case 4420
                Return "Peckelsheim"
            Case 4421
                Return "Borgentreich"
            Case 4422
                Return "Trendelburg"
            Case 4423
                Return "Oedelsheim"
            Case 4424
                Return "Dransfeld"
            Case 4425
                Return "Göttingen"
            Case 4426
                Return "Ebergötzen"
            Case 4427
                Return "Duderstadt"
            Case 4428
                Return "Weißenborn-Lüderode"
            Case 4429
                Return "Bad Sachsa"
            ' The direction word repeats the start of the place name. A test for names beginning
            ' with "Nord" would also match 2409 "Norden" and 2516 "Nordenham", so direction
            ' detection has to look at the last word, not the first.
            Case 4430
                Return "Nordhausen Nord"
            Case 4431
                Return "Stolberg (Harz)"
            Case 4432
                Return "Dankrode"
            Case 4433
                Return "Wippra"
            Case 4434
                Return "Mansfeld"
            Case 4435
                Return "Lutherstadt Eisleben"
            Case 4436
                Return "Wettin"
            Case 4437
                Return "Halle (Saale) Nord"
            Case 4438
                Return "Landsberg"
            Case 4439
                Return "Brehna"
            Case 4440
                Return "Delitzsch"
            Case 4441
                Return "Bad Düben"
            Case 4442
                Return "Mockrehna"
            ' 4444 returns the plain "Torgau". The West sheet is 1 lower.
            Case 4443
                Return "Torgau West"
            Case 4444
                Return "Torgau"
            Case 4445
                Return "Falkenberg (Elster)"
            Case 4446
                Return "Bad Liebenwerda"
            Case 4447
                Return "Rückersdorf"
            Case 4448
                Return "Lauchhammer-Grünewalde"
            ' 4450 returns the plain "Senftenberg", 1 higher.
            Case 4449
                Return "Senftenberg West"
            Case 4450
                Return "Senftenberg"
            Case 4451
                Return "Welzow"
            Case 4452
                Return "Spremberg"
            ' 4553 returns "Weißwasser Süd", 100 higher.
            Case 4453
                Return "Weißwasser"
            Case 4454
                Return "Bad Muskau"
            Case 4503
                Return "Straelen"
            Case 4504
                Return "Kerken"
            Case 4505
                Return "Moers"
            Case 4506
                Return "Duisburg"
            Case 4507
                Return "Muelheim an der Ruhr"
            Case 4508
                Return "Essen"
            Case 4509
                Return "Bochum"
            Case 4510
                Return "Witten"
            Case 4511
                Return "Schwerte"
            Case 4512
                Return "Meneden"
            Case 4513
                Return "Neheim-Huesten"
            Case 4514
                Return "Moehnesee"
            Case 4515
                Return "Hirschberg"
            Case 4516
                Return "Warstein"
            Case 4517
                Return "Alme"
            Case 4518
                Return "Madfeld"
            Case 4519
                Return "Marsberg"
            Case 4520
                Return "Warburg"
            Case 4521
                Return "Liebenau"
            Case 4522
                Return "Hofgeismar"
            ' This string holds an abbreviated and a spelled-out form of the name, the second in
            ' parentheses. Matching either form needs a substring search rather than equality.
            Case 4523
                Return "Hann. Münden (Hannoversch Münden)"
            Case 4524
                Return "Scheden"
            ' "Friedland" is also returned for 2347.
            Case 4525
                Return "Friedland"
            Case 4526
                Return "Gleichen"
            Case 4527
                Return "Berlingerode"
            Case 4528
                Return "Worbis"
            Case 4529
                Return "Bleicherode"
            Case 4530
                Return "Nordhausen Süd"
            Case 4531
                Return "Heringen (Helme)"
            Case 4532
                Return "Kelbra"
            Case 4533
                Return "Sangerhausen"
            Case 4534
                Return "Allstedt"
            Case 4535
                Return "Erdeborn"
            Case 4536
                Return "Teutschenthal"
            Case 4537
                Return "Halle (Saale) Süd"
            ' Halle has three sheets: 4437 Nord, 4537 Süd and 4538 Ost. Ost is one column east
            ' of Süd, and Süd is one block below Nord.
            Case 4538
                Return "Halle (Saale) Ost"
            Case 4539
                Return "Schkeuditz Nord"
            Case 4540
                Return "Zschortau"
            Case 4541
                Return "Eilenburg"
            Case 4542
                Return "Hohburg"
            Case 4543
                Return "Gneisenau St. Schildau"
            Case 4544
                Return "Belgern"
            Case 4545
                Return "Mühlberg (Elbe)"
            Case 4546
                Return "Gröditz"
            Case 4547
                Return "Elsterwerda"
            Case 4548
                Return "Lauchhammer"
            Case 4549
                Return "Schwarzheide N. L."
            Case 4550
                Return "Lauta"
            Case 4551
                Return "Hoyerswerda"
            Case 4552
                Return "Weißkollm"
            Case 4553
                Return "Weißwasser Süd"
            Case 4554
                Return "Weißkeißel"
            ' 4555 ends the 45xx block at column 55.
            Case 4555
                Return "Pechern"
            Case 4603
                Return "Nettetal"
            Case 4604
                Return "Kempen"
            Case 4605
                Return "Krefeld"
            ' 4706 returns "Duesseldorf", 100 higher. The hyphenated sheet is one block above the
            ' plain one, as with 1838 and 1938.
            Case 4606
                Return "Duesseldorf-Kaiserswerth"
            Case 4607
                Return "Heiligenhaus"
            Case 4608
                Return "Velbert"
            Case 4609
                Return "Hattingen"
            Case 4610
                Return "Hagen"
            Case 4611
                Return "Hagen-Hohenlimburg"
            Case 4612
                Return "Iserlohn"
            Case 4613
                Return "Balve"
            Case 4614
                Return "Arnsberg"
            Case 4615
                Return "Meschede"
            Case 4616
                Return "Olsberg"
            Case 4617
                Return "Brilon"
            Case 4618
                Return "Adorf"
            Case 4619
                Return "Mengeringhausen"
            Case 4620
                Return "Arolsen"
            Case 4621
                Return "Wolfhagen"
            Case 4622
                Return "Kassel West"
            Case 4623
                Return "Kassel Ost"
            Case 4624
                Return "Hedemünden"
            Case 4625
                Return "Witzenhausen"
            Case 4626
                Return "Heilbad Heiligenstadt"
            Case 4627
                Return "Leinefelde West"
            Case 4628
                Return "Leinefeld Ost"
            Case 4629
                Return "Menteroda"
            Case 4630
                Return "Schemberg"
            Case 4631
                Return "Sonderhausen"
            Case 4632
                Return "Bad Frankenhausen (Kyffh.)"
            Case 4633
                Return "Artern (Unstrut)"
            Case 4634
                Return "Ziegelroda"
            Case 4635
                Return "Querfurt"
            Case 4636
                Return "Mücheln (Geiseltal)"
            Case 4637
                Return "Merseburg (Saale)"
            Case 4638
                Return "Leuna"
            Case 4639
                Return "Leipzig West"
            Case 4640
                Return "Leipzig"
            Case 4641
                Return "Taucha"
            Case 4642
                Return "Wurzen"
            Case 4643
                Return "Dahlen"
            Case 4644
                Return "Oschatz-Merkwitz"
            Case 4645
                Return "Riesa"
            Case 4646
                Return "Zeithain"
            Case 4647
                Return "Hirschfeld"
            Case 4648
                Return "Ortrand"
            Case 4649
                Return "Schwepnitz"
            Case 4650
                Return "Bernsdorf"
            Case 4651
                Return "Wittichenau"
            Case 4652
                Return "Lohsa"
            Case 4653
                Return "Klitten"
            Case 4654
                Return "Rietschen"
            ' 6627 "Rothenburg ob der Tauber" begins with the same word. A StartsWith test on
            ' "Rothenburg" matches both.
            Case 4655
                Return "Rothenburg (Oberlausitz)"
            ' This Ost sheet has no West or plain partner among the cases. Stripping the direction
            ' yields a name that no other sheet returns.
            Case 4656
                Return "Nieder Neundorf Ost"
            Case 4702
                Return "Elmpt"
            Case 4703
                Return "Schwalmtal"
            Case 4704
                Return "Viersen"
            Case 4705
                Return "Willich"
            Case 4706
                Return "Duesseldorf"
            Case 4707
                Return "Mettmann"
            ' 4708 and 4709 share the prefix "Wuppertal-". No sheet returns "Wuppertal" alone.
            Case 4708
                Return "Wuppertal-Elberfeld"
            Case 4709
                Return "Wuppertal-Barmen"
            Case 4710
                Return "Radevormwald"
            Case 4711
                Return "Luedenscheid"
            Case 4712
                Return "Altena"
            Case 4713
                Return "Plettenberg"
            Case 4714
                Return "Endorf"
            Case 4715
                Return "Eslohe (Sauerland)"
            Case 4716
                Return "Boedefeld"
            Case 4717
                Return "Niedersfeld"
            Case 4718
                Return "Goddelsheim"
            Case 4719
                Return "Korbach"
            Case 4720
                Return "Waldeck"
            Case 4721
                Return "Naumburg"
            Case 4722
                Return "Niederzwehren"
            Case 4723
                Return "Oberkaufungen"
            Case 4724
                Return "Großalmerode"
            Case 4725
                Return "Bad Sooden-Allendorf"
            Case 4726
                Return "Grebendorf"
            Case 4727
                Return "Küllstedt"
            Case 4728
                Return "Mühlausen (Thüringen) Nord"
            Case 4729
                Return "Schlotheim"
            Case 4730
                Return "Ebeleben"
            Case 4731
                Return "Greußen"
            Case 4732
                Return "Kindelbrück"
            Case 4733
                Return "Oberheldrungen"
            Case 4734
                Return "Wiehe"
            Case 4735
                Return "Nebra (Unstrut)"
            Case 4736
                Return "Freyburg (Unstrut)"
            Case 4737
                Return "Weißenfles Nord"
            Case 4738
                Return "Bad Dürrenberg"
            Case 4739
                Return "Zwenkau"
            ' Leipzig has 4639 West, 4640 for the plain name and 4740 Süd.
            Case 4740
                Return "Leipzig Süd"
            Case 4741
                Return "Naunhof"
            Case 4742
                Return "Grimma"
            Case 4743
                Return "Mutzschen"
            Case 4744
                Return "Oschatz"
            Case 4745
                Return "Riesa-Pausitz"
            Case 4746
                Return "Zehren"
            Case 4747
                Return "Großenhain"
            Case 4748
                Return "Radeburg"
            Case 4749
                Return "Königsbrück"
            Case 4750
                Return "Kamenz"
            Case 4751
                Return "Panschwitz-Kuckau"
            Case 4752
                Return "Großdubrau"
            ' 3947 returns "Baruth (Mark)". Removing bracketed qualifiers turns both into
            ' "Baruth".
            Case 4753
                Return "Baruth"
            ' 4755 returns "Niesky Ost". The Ost sheet is 1 higher.
            Case 4754
                Return "Niesky"
            Case 4755
                Return "Niesky Ost"
            Case 4756
                Return "Zodel"
            Case 4802
                Return "Wassenberg"
            Case 4803
                Return "Wegberg"
            Case 4804
                Return "Moenchengladbach"
            Case 4805
                Return "Korschenbroich"
            Case 4806
                Return "Neuss"
            Case 4807
                Return "Hilden"
            Case 4808
                Return "Solingen"
            Case 4809
                Return "Remscheid"
            Case 4810
                Return "Wipperfuerth"
            Case 4811
                Return "Meinerzhagen"
            Case 4812
                Return "Herscheid"
            Case 4813
                Return "Attendorn"
            Case 4814
                Return "Lennestadt"
            Case 4815
                Return "Schmallenberg"
            Case 4816
                Return "Girkhausen"
            Case 4817
                Return "Winterberg"
            Case 4818
                Return "Medebach"
            ' 2844 returns "Fürstenberg/Havel". A StartsWith test on "Fürstenberg" matches both.
            Case 4819
                Return "Fürstenberg"
            Case 4820
                Return "Bad Wildungen"
            Case 4821
                Return "Fritzlar"
            Case 4822
                Return "Gudensberg"
            Case 4823
                Return "Melsungen"
            Case 4824
                Return "Hessisch Lichtenau"
            Case 4825
                Return "Waldkappel"
            Case 4826
                Return "Eschwege"
            Case 4827
                Return "Treffurt"
            Case 4828
                Return "Mühlhausen (Thüringen) Süd"
            Case 4829
                Return "Bad Langensalza"
            Case 4830
                Return "Großvargula"
            Case 4831
                Return "Gebesee"
            Case 4832
                Return "Sömmerda"
            Case 4833
                Return "Kölleda"
            Case 4834
                Return "Buttstädt"
            Case 4835
                Return "Eckartsberga"
            Case 4836
                Return "Naumburg (Saale)"
            Case 4837
                Return "Weißenfels Süd"
            Case 4838
                Return "Hohenmölsen"
            Case 4839
                Return "Groitzsch"
            Case 4840
                Return "Borna"
            Case 4841
                Return "Borna Ost"
            Case 4842
                Return "Colditz"
            Case 4843
                Return "Leisnig"
            Case 4844
                Return "Döbeln"
            Case 4845
                Return "Lommatzsch"
            Case 4846
                Return "Meißen"
            ' 4140 returns "Coswig (Anhalt)". An equality test separates the two sheets.
            Case 4847
                Return "Coswig"
            Case 4848
                Return "Dresden Nord"
            Case 4849
                Return "Radeberg"
            Case 4850
                Return "Großröhrsdorf"
            Case 4851
                Return "Bischofswerda"
            Case 4852
                Return "Bautzen"
            Case 4853
                Return "Weißenberg"
            ' 4954 returns "Löbau", 100 higher.
            Case 4854
                Return "Löbau Nord"
            Case 4855
                Return "Görlitz"
            ' 4856 ends the 48xx block at column 56. 4656 and 4756 also reach 56, and no sheet in
            ' the table lies further east.
            Case 4856
                Return "Ludwigsdorf"
            ' 4901 is the only sheet in column 01, the westernmost in the table. Valid numbers end
            ' in 01 to 56, so any value ending in 00 or 57 to 99 returns "".
            Case 4901
                Return "Selfkant"
            Case 4902
                Return "Heinsberg"
            Case 4903
                Return "Erkelenz"
            Case 4904
                Return "Titz"
            Case 4905
                Return "Grevenbroich"
            Case 4906
                Return "Pulheim"
            Case 4907
                Return "Leverkusen"
            Case 4908
                Return "Burscheid"
            Case 4909
                Return "Kuerten"
            Case 4910
                Return "Lindlar"
            Case 4911
                Return "Gummersbach"
            Case 4912
                Return "Drolshagen"
            Case 4913
                Return "Olpe"
            Case 4914
                Return "Kirchhundem"
            Case 4915
                Return "Wingeshausen"
            Case 4916
                Return "Bad Berleburg"
            Case 4917
                Return "Battenberg (Eder)"
            Case 4918
                Return "Frankenberg (Eder)"
            Case 4919
                Return "Frankenau"
            Case 4920
                Return "Armsfeld"
            Case 4921
                Return "Borken (Hessen)"
            Case 4922
                Return "Homberg (Efze)"
            Case 4923
                Return "Altmorschen"
            Case 4924
                Return "Seifertshausen"
            Case 4925
                Return "Sontra"
            Case 4926
                Return "Herleshausen"
            Case 4927
                Return "Creuzburg"
            Case 4928
                Return "Mihla"
            ' "Behringen" is also returned for 2825.
            Case 4929
                Return "Behringen"
            Case 4930
                Return "Gräfentonna"
            Case 4931
                Return "Erfurt Nordwest"
            Case 4932
                Return "Erfurt Nord"
            ' Weimar has three sheets: 4933 Nordwest, 4934 Nord and 5033 plain. The plain sheet is
            ' 100 above Nordwest, not above Nord, so the compass word alone does not fix the
            ' numeric offset.
            Case 4933
                Return "Weimar Nordwest"
            Case 4934
                Return "Weimar Nord"
            Case 4935
                Return "Apolda"
            Case 4936
                Return "Camburg"
            Case 4937
                Return "Osterfeld"
            Case 4938
                Return "Zeitz"
            Case 4939
                Return "Meuselwitz"
            ' 5040 returns "Altenburg", 100 higher.
            Case 4940
                Return "Altenburg Nord"
            Case 4941
                Return "Frohburg"
            Case 4942
                Return "Rochlitz"
            Case 4943
                Return "Geringswalde"
            Case 4944
                Return "Waldheim"
            Case 4945
                Return "Roßwein"
            Case 4946
                Return "Mohorn"
            Case 4947
                Return "Wilsdruff"
            Case 4948
                Return "Dresden"
            ' Dresden uses 4848 Nord, 4948 for the plain name and 4949 Ost. The plain sheet is
            ' one block below Nord, and Ost is one column east of it.
            Case 4949
                Return "Dresden Ost"
            Case 4950
                Return "Stolpen"
            Case 4951
                Return "Neustadt in Sachsen"
            Case 4952
                Return "Wilthen"
            Case 4953
                Return "Ebersbach"
            Case 4954
                Return "Löbau"
            Case 4955
                Return "Ostritz"
            Case 5002
                Return "Geilenkirchen"
            Case 5003
                Return "Linnich"
            Case 5004
                Return "Juelich"
            Case 5005
                Return "Bergheim"
            Case 5006
                Return "Frechen"
            ' 5008 and 5108 begin with "Koeln-", so a StartsWith test on "Koeln" matches three
            ' sheets.
            Case 5007
                Return "Koeln"
            Case 5008
                Return "Koeln-Muelheim"
            Case 5009
                Return "Overath"
            Case 5010
                Return "Engelskirchen"
            Case 5011
                Return "Wiehl"
            Case 5012
                Return "Reichshof"
            Case 5013
                Return "Kreuztal"
            Case 5014
                Return "Hilchenbach"
            Case 5015
                Return "Erndtebrueck"
            Case 5016
                Return "Bad Laasphe"
            Case 5017
                Return "Biedenkopf"
            Case 5018
                Return "Wetter (Hessen)"
            Case 5019
                Return "Gemünden (Wohra)"
            Case 5020
                Return "Gilserberg"
            Case 5021
                Return "Ziegenhain"
            Case 5022
                Return "Schwarzenborn"
            Case 5023
                Return "Ludwigseck"
            Case 5024
                Return "Rotenburg a.d. Fulda"
            Case 5025
                Return "Hönebach"
            Case 5026
                Return "Berka (Werra)"
            Case 5027
                Return "Eisenach"
            ' 5027 returns "Eisenach". The Ost sheet is 1 higher.
            Case 5028
                Return "Eisenach Ost"
            ' 5129 returns "Waltershausen", 100 higher.
            Case 5029
                Return "Waltershausen Nord"
            Case 5030
                Return "Gotha"
            ' Erfurt spans four sheets: 4931 Nordwest, 4932 Nord, 5031 West and 5032 with the
            ' plain name. The plain name sits on the south-east sheet of the square.
            Case 5031
                Return "Erfurt West"
            Case 5032
                Return "Erfurt"
            Case 5033
                Return "Weimar"
            Case 5034
                Return "Magdala"
            ' 5135 returns "Jena Süd", 100 higher.
            Case 5035
                Return "Jena"
            Case 5036
                Return "Bürgel"
            Case 5037
                Return "Eisenberg"
            ' 5138 returns "Gera", 100 higher.
            Case 5038
                Return "Gera Nord"
            Case 5039
                Return "Kayna"
            Case 5040
                Return "Altenburg"
            Case 5041
                Return "Langenleuba-Niederhain"
            Case 5042
                Return "Burgstädt"
            Case 5043
                Return "Mittweida"
            Case 5044
                Return "Frankenberg"
            ' 5046 returns "Freiberg". The West sheet is 1 lower.
            Case 5045
                Return "Freiberg West"
            Case 5046
                Return "Freiberg"
            Case 5047
                Return "Freital"
            Case 5048
                Return "Kreischa"
            Case 5049
                Return "Pirna"
            Case 5050
                Return "Bad Schandau"
            Case 5051
                Return "Sebnitz"
            Case 5052
                Return "Hinterhermsdorf"
            Case 5053
                Return "Neugersdorf"
            ' 5154 returns "Zittau", 100 higher.
            Case 5054
                Return "Zittau Nord"
            Case 5055
                Return "Hirschfelde"
            Case 5102
                Return "Herzogenrath"
            Case 5103
                Return "Eschweiler"
            Case 5104
                Return "Dueren"
            Case 5105
                Return "Noervenich"
            Case 5106
                Return "Kerpen"
            Case 5107
                Return "Bruehl"
            Case 5108
                Return "Koeln-Porz"
            Case 5109
                Return "Lohmar"
            Case 5110
                Return "Ruppichteroth"
            Case 5111
                Return "Waldbröl"
            Case 5112
                Return "Morsbach"
            Case 5113
                Return "Freudenberg"
            Case 5114
                Return "Siegen"
            Case 5115
                Return "Ewersbach"
            Case 5116
                Return "Eibelshausen"
            Case 5117
                Return "Buchenau"
            Case 5118
                Return "Marburg"
            Case 5119
                Return "Kirchhain"
            Case 5120
                Return "Neustadt (Hessen)"
            Case 5121
                Return "Schrecksbach"
            ' "Neukirchen" is also returned for 1118.
            Case 5122
                Return "Neukirchen"
            Case 5123
                Return "Niederaula"
            Case 5124
                Return "Bad Hersfeld"
            Case 5125
                Return "Friedewald"
            Case 5126
                Return "Vacha"
            Case 5127
                Return "Bad Salzungen"
            Case 5128
                Return "Ruhla"
            Case 5129
                Return "Waltershausen"
            Case 5130
                Return "Ohrdruf"
            Case 5131
                Return "Arnstadt"
            Case 5132
                Return "Marlishausen"
            Case 5133
                Return "Kranichfeld"
            Case 5134
                Return "Blankenhain"
            Case 5135
                Return "Jena Süd"
            Case 5136
                Return "Stadtroda"
            Case 5137
                Return "Münchenbernsdorf"
            Case 5138
                Return "Gera"
            Case 5139
                Return "Ronneburg"
            Case 5140
                Return "Crimmitschau"
            Case 5141
                Return "Glauchau"
            Case 5142
                Return "Hohenstein-Ernstthal"
            ' 5243 returns "Chemnitz Süd", 100 higher.
            Case 5143
                Return "Chemnitz"
            Case 5144
                Return "Flöha"
            Case 5145
                Return "Brand-Erbisdorf"
            Case 5146
                Return "Lichtenberg (Erzgebirge)"
            Case 5147
                Return "Frauenstein"
            Case 5148
                Return "Dippoldiswalde"
            Case 5149
                Return "Kurort Bad Gottleuba"
            Case 5150
                Return "Rosenthal-Bielatal"
            Case 5151
                Return "Reinhardtsdorf-Schöna"
            Case 5152
                Return "Raumberg"
            Case 5153
                Return "Waltersdorf"
            Case 5154
                Return "Zittau"
            Case 5202
                Return "Aachen"
            Case 5203
                Return "Stolberg (Rheinland)"
            Case 5204
                Return "Kreuzau"
            Case 5205
                Return "Vettweis"
            Case 5206
                Return "Erp"
            Case 5207
                Return "Bornheim"
            Case 5208
                Return "Bonn"
            Case 5209
                Return "Siegburg"
            Case 5210
                Return "Eitorf"
            Case 5211
                Return "Weyerbusch"
            Case 5212
                Return "Wissen"
            Case 5213
                Return "Betzdorf"
            Case 5214
                Return "Burbach"
            Case 5215
                Return "Dillenburg"
            Case 5216
                Return "Oberscheld"
            Case 5217
                Return "Gladenbach"
            Case 5218
                Return "Niederwalgern"
            Case 5219
                Return "Amöneburg"
            Case 5220
                Return "Kirtorf"
            Case 5221
                Return "Alsfeld"
            Case 5222
                Return "Grebenau"
            Case 5223
                Return "Queck"
            Case 5224
                Return "Eiterfeld"
            Case 5225
                Return "Geisa"
            Case 5226
                Return "Stadtlengsfeld"
            ' 5127 returns "Bad Salzungen", 100 lower.
            Case 5227
                Return "Bad Salzungen Süd"
            Case 5228
                Return "Kurort Schmalkalden"
            Case 5229
                Return "Tambach Dietharz"
            Case 5230
                Return "Oberhof"
            Case 5231
                Return "Ilmenau"
            Case 5232
                Return "Stadtilm"
            ' 5234 returns "Rudolstadt". The West sheet is 1 lower.
            Case 5233
                Return "Rudolstadt West"
            Case 5234
                Return "Rudolstadt"
            Case 5235
                Return "Pößneck Nord"
            Case 5236
                Return "Neustadt Orla"
            Case 5237
                Return "Triptis"
            Case 5238
                Return "Weida"
            Case 5239
                Return "Teichwolframsdorf"
            Case 5240
                Return "Zwickau"
            Case 5241
                Return "Zwickau Ost"
            Case 5242
                Return "Stollberg (Erzgebirge)"
            Case 5243
                Return "Chemnitz Süd"
            Case 5244
                Return "Zschopau"
            Case 5245
                Return "Lengefeld"
            Case 5246
                Return "Sayda"
            Case 5247
                Return "Rechenberg-Bienenmühle"
            ' 3910 returns "Altenberge", one letter longer. A StartsWith test on "Altenberg"
            ' matches both sheets.
            Case 5248
                Return "Altenberg"
            ' "Liebenau" is returned for three sheets: 3320, 4521 and 5249.
            Case 5249
                Return "Liebenau"
            Case 5303
                Return "Roetgen"
            Case 5304
                Return "Nideggen"
            Case 5305
                Return "Zuelpich"
            Case 5306
                Return "Euskirchen"
            Case 5307
                Return "Rheinbach"
            Case 5308
                Return "Bonn-Bad Godesberg"
            Case 5309
                Return "Königswinter"
            Case 5310
                Return "Asbach"
            ' "Altenkirchen" is also returned for 1346.
            Case 5311
                Return "Altenkirchen"
            Case 5312
                Return "Hachenburg"
            ' 5412 "Selters (Ww)" carries the same parenthesised abbreviation. Removing bracketed
            ' qualifiers removes it from both.
            Case 5313
                Return "Bad Marienberg (Ww)"
            Case 5314
                Return "Rennerod"
            Case 5315
                Return "Herborn"
            Case 5316
                Return "Ballersbach"
            Case 5317
                Return "Rodheim-Bieber"
            Case 5318
                Return "Allendorf (Lumda)"
            Case 5319
                Return "Londorf"
            Case 5320
                Return "Burg-Gemünden"
            Case 5321
                Return "Storndorf"
            Case 5322
                Return "Lauterbach (Hessen)"
            Case 5323
                Return "Schlitz"
            Case 5324
                Return "Hünfeld"
            Case 5325
                Return "Spahl"
            Case 5326
                Return "Tann (Rhön)"
            Case 5327
                Return "Oepfersdorf"
            Case 5328
                Return "Wasungen"
            Case 5329
                Return "Suhl West"
            Case 5330
                Return "Suhl"
            ' "Ilmenau" is also returned for 5231, one block up in the same column, so only
            ' the number tells the two apart.
            Case 5331
                Return "Ilmenau"
            Case 5332
                Return "Königsee"
            Case 5333
                Return "Bad Blankenburg"
            Case 5334
                Return "Saalfeld (Saale)"
            Case 5335
                Return "Pößnick"
            Case 5336
                Return "Knau"
            Case 5337
                Return "Zeulenroda"
            Case 5338
                Return "Triebes"
            Case 5339
                Return "Greiz"
            ' Zwickau has 5240, 5241 Ost and 5340 Süd, so the Süd sheet is 100 above the plain
            ' one.
            Case 5340
                Return "Zwickau Süd"
            Case 5341
                Return "Wilkau-Haßlau"
            Case 5342
                Return "Zwönitz"
            Case 5343
                Return "Ehrenfriedersdorf"
            Case 5344
                Return "Marienberg"
            Case 5345
                Return "Zöblitz"
            Case 5346
                Return "Olbernhau"
            ' This Ost sheet ends the 53xx block at column 47 and has no West or plain partner.
            Case 5347
                Return "Deutscheinsiedel Ost"
            Case 5403
                Return "Monschau"
            Case 5404
                Return "Schleiden"
            Case 5405
                Return "Mechernich"
            Case 5406
                Return "Bad Muenstereifel"
            Case 5407
                Return "Altenahr"
            Case 5408
                Return "Bad Neuenahr-Ahrweiler"
            Case 5409
                Return "Linz am Rhein"
            Case 5410
                Return "Waldbreitbach"
            Case 5411
                Return "Dierdorf"
            Case 5412
                Return "Selters (Ww)"
            Case 5413
                Return "Westerburg"
            Case 5414
                Return "Mengerskirchen"
            Case 5415
                Return "Merenberg"
            Case 5416
                Return "Braunfels"
            Case 5417
                Return "Wetzlar"
            Case 5418
                Return "Gießen"
            Case 5419
                Return "Laubach"
            Case 5420
                Return "Schotten"
            Case 5421
                Return "Ulrichstein"
            Case 5422
                Return "Herbstein"
            Case 5423
                Return "Großenlüder"
            Case 5424
                Return "Fulda"
            Case 5425
                Return "Kleinsassen"
            Case 5426
                Return "Hilders"
            Case 5427
                Return "Helmershausen"
            Case 5428
                Return "Meiningen"
            Case 5429
                Return "Themar"
            ' Suhl has 5329 West, 5330 for the plain name and 5430 Süd.
            Case 5430
                Return "Suhl Süd"
            Case 5431
                Return "Schönbrunn"
            Case 5432
                Return "Neuhaus am Rennweg"
            Case 5433
                Return "Gräfenthal"
            Case 5434
                Return "Leutenberg"
            Case 5435
                Return "Liebengrün"
            Case 5436
                Return "Schleiz"
            Case 5437
                Return "Mühltroff"
            ' 5538 returns "Plauen", 100 higher.
            Case 5438
                Return "Plauen Nord"
            Case 5439
                Return "Treuen"
            Case 5440
                Return "Auerbach (Vogtland)"
            Case 5441
                Return "Schneeberg"
            Case 5442
                Return "Aue"
            ' 5444 returns the plain name, and this West sheet is 1 lower. The hyphen belongs to
            ' the place name itself, so splitting on a hyphen to find a suffix would cut this name
            ' apart.
            Case 5443
                Return "Annaberg-Buchholz West"
            Case 5444
                Return "Annaberg-Buchholz"
            Case 5445
                Return "Hirtstein"
            Case 5504
                Return "Hellenthal"
            Case 5505
                Return "Blankenheim"
            Case 5506
                Return "Aremberg"
            Case 5507
                Return "Hönningen"
            Case 5508
                Return "Kempenich"
            Case 5509
                Return "Burgbrohl"
            Case 5510
                Return "Neuwied"
            Case 5511
                Return "Bendorf"
            Case 5512
                Return "Montabaur"
            Case 5513
                Return "Meudt"
            Case 5514
                Return "Hadamar"
            Case 5515
                Return "Weilburg"
            Case 5516
                Return "Weilmünster"
            Case 5517
                Return "Cleeberg"
            Case 5518
                Return "Butzbach"
            Case 5519
                Return "Hungen"
            Case 5520
                Return "Nidda"
            Case 5521
                Return "Gedern"
            Case 5522
                Return "Freiensteinau"
            Case 5523
                Return "Neuhof"
            Case 5524
                Return "Weyhers"
            Case 5525
                Return "Gersfeld (Rhön)"
            ' "a.d." is written here without a following space, while 5024 writes "a.d. Fulda"
            ' with one. Matching on the abbreviation needs both forms.
            Case 5526
                Return "Bischofsheim a.d.Rhön"
            Case 5527
                Return "Mellrichstadt"
            Case 5528
                Return "Rentwertshausen"
            ' 5629 returns "Römhild", 100 higher.
            Case 5529
                Return "Römhild Nord"
            Case 5530
                Return "Hilburghausen"
            Case 5531
                Return "Eisfeld"
            Case 5532
                Return "Steinach"
            Case 5533
                Return "Tettau"
            Case 5534
                Return "Lehesten"
            Case 5535
                Return "Moorbad Lobenstein"
            ' "Hirschberg" is also returned for 4515.
            Case 5536
                Return "Hirschberg"
            Case 5537
                Return "Gefell"
            Case 5538
                Return "Plauen"
            Case 5539
                Return "Oelsnitz"
            Case 5540
                Return "Falkenstein (Vogtland)"
            Case 5541
                Return "Eibenstock"
            Case 5542
                Return "Johanngeorgenstadt"
            Case 5543
                Return "Kurort Oberwiesenthal"
            Case 5544
                Return "Bärenstein"
            Case 5603
                Return "Wischeid"
            Case 5604
                Return "Hallschlag"
            Case 5605
                Return "Stadtkyll"
            ' The name begins with Ü. An ordinal sort places it after every name that starts with
            ' an ASCII letter.
            Case 5606
                Return "Üxheim"
            Case 5607
                Return "Adenau"
            Case 5608
                Return "Virneburg"
            Case 5609
                Return "Mayen"
            Case 5610
                Return "Bassenheim"
            Case 5611
                Return "Koblenz"
            Case 5612
                Return "Bad Ems"
            Case 5613
                Return "Schaumburg"
            Case 5614
                Return "Limburg an der Lahn"
            Case 5615
                Return "Villmar"
            Case 5616
                Return "Grävenwiesbach"
            Case 5617
                Return "Usingen"
            Case 5618
                Return "Friedberg (Hessen)"
            Case 5619
                Return "Staden"
            Case 5620
                Return "Ortenberg"
            Case 5621
                Return "Wenings"
            Case 5622
                Return "Steinau a.d. Straße"
            Case 5623
                Return "Schlüchtern"
            Case 5624
                Return "Bad Brückenau"
            Case 5625
                Return "Wildflecken"
            Case 5626
                Return "Sandberg"
            Case 5627
                Return "Bad Neustadt a.d.Saale"
            Case 5628
                Return "Bad Königshofen i.Grabfeld"
            Case 5629
                Return "Römhild"
            Case 5630
                Return "Bad Rodach bei Coburg"
            Case 5631
                Return "Meeder"
            Case 5632
                Return "Neustadt bei Coburg"
            Case 5633
                Return "Sonneberg"
            Case 5634
                Return "Teuschnitz"
            Case 5635
                Return "Nordhalben"
            Case 5636
                Return "Naila"
            Case 5637
                Return "Hof"
            Case 5638
                Return "Triebel (Vogtland)"
            ' "Adorf" is also returned for 4618.
            Case 5639
                Return "Adorf"
            Case 5640
                Return "Klingenthal (Sachsen)"
            ' 5640 returns "Klingenthal (Sachsen)", and this sheet adds a hyphenated word after
            ' the parenthesis. A StartsWith test on 5640's text matches both.
            Case 5641
                Return "Klingenthal (Sachsen)-Aschberg"
            Case 5703
                Return "Bleialf"
            Case 5704
                Return "Prüm"
            Case 5705
                Return "Gerolstein"
            Case 5706
                Return "Hillesheim"
            Case 5707
                Return "Kelberg"
            Case 5708
                Return "Kaisersesch"
            Case 5709
                Return "Kaifenheim"
            Case 5710
                Return "Münstermeifeld"
            Case 5711
                Return "Boppard"
            Case 5712
                Return "Dachsenhausen"
            Case 5713
                Return "Katzenelnbogen"
            Case 5714
                Return "Kettenbach"
            Case 5715
                Return "Idstein"
            Case 5716
                Return "Oberreifenberg"
            Case 5717
                Return "Bad Homburg v.d.H."
            Case 5718
                Return "Ilbenstadt"
            Case 5719
                Return "Altenstadt"
            Case 5720
                Return "Büdingen"
            Case 5721
                Return "Gelnhausen"
            Case 5722
                Return "Salmünster"
            Case 5723
                Return "Altengronau"
            Case 5724
                Return "Zeitlofs"
            Case 5725
                Return "Stangenroth"
            ' 5826 returns "Bad Kissingen Süd". The two form a Nord/Süd pair 100 apart with no
            ' plain sheet.
            Case 5726
                Return "Bad Kissingen Nord"
            Case 5727
                Return "Münnerstadt"
            Case 5728
                Return "Oberlauringen"
            Case 5729
                Return "Alsleben"
            Case 5730
                Return "Heldburg"
            Case 5731
                Return "Coburg"
            Case 5732
                Return "Sonnefeld"
            Case 5733
                Return "Kronach"
            Case 5734
                Return "Wallenfels"
            Case 5735
                Return "Schwarzenbach a.Wald"
            Case 5736
                Return "Helmbrechts"
            Case 5737
                Return "Schwarzenbach a.d.Saale"
            Case 5738
                Return "Rehau"
            Case 5739
                Return "Bad Elster"
            Case 5740
                Return "Wernitzgrün"
            Case 5802
                Return "Sevenig (Our)"
            Case 5803
                Return "Leidenborn"
            Case 5804
                Return "Schönecken"
            Case 5805
                Return "Mürlenbach"
            Case 5806
                Return "Daun"
            Case 5807
                Return "Gillenfeld"
            Case 5808
                Return "Cochem"
            Case 5809
                Return "Treis-Karden"
            Case 5810
                Return "Dommershausen"
            Case 5811
                Return "Kestert"
            Case 5812
                Return "St.Goarshausen"
            Case 5813
                Return "Nastätten"
            Case 5814
                Return "Bad Schwalbach"
            Case 5815
                Return "Wehen"
            Case 5816
                Return "Königstein i.T."
            ' 5817 and 5818 form a West/Ost pair 1 apart with no plain sheet.
            Case 5817
                Return "Frankfurt a.M. West"
            Case 5818
                Return "Frankfurt a.M. Ost"
            Case 5819
                Return "Hanau"
            Case 5820
                Return "Langenselbold"
            Case 5821
                Return "Bieber"
            Case 5822
                Return "Wiesen"
            Case 5823
                Return "Burgsinn"
            Case 5824
                Return "Gräfendorf"
            Case 5825
                Return "Hammelburg"
            Case 5826
                Return "Bad Kissingen Süd"
            Case 5827
                Return "Maßbach"
            Case 5828
                Return "Stadtlauringen"
            ' 5920 ends with the same "i.UFr." abbreviation. Removing that suffix needs a text
            ' rule, since it is not in parentheses.
            Case 5829
                Return "Hofheim i.UFr."
            Case 5830
                Return "Pfarrweisach"
            Case 5831
                Return "Seßlach"
            Case 5832
                Return "Lichtenfels"
            Case 5833
                Return "Burgkunstadt"
            Case 5834
                Return "Kulmbach"
            Case 5835
                Return "Stadtsteinach"
            Case 5836
                Return "Münchberg"
            Case 5837
                Return "Weißenstadt"
            Case 5838
                Return "Selb"
            ' "Schönberg" is also returned for 2131.
            Case 5839
                Return "Schönberg"
            Case 5902
                Return "Dasburg"
            Case 5903
                Return "Neuerburg"
            Case 5904
                Return "Waxweiler"
            Case 5905
                Return "Kyllburg"
            Case 5906
                Return "Manderscheid"
            Case 5907
                Return "Hasborn"
            Case 5908
                Return "Alf"
            Case 5909
                Return "Zell (Mosel)"
            Case 5910
                Return "Kastellaun"
            Case 5911
                Return "Kisselbach"
            Case 5912
                Return "Kaub"
            Case 5913
                Return "Presberg"
            Case 5914
                Return "Eltville am Rhein"
            Case 5915
                Return "Wiesbaden"
            Case 5916
                Return "Hochheim am Main"
            Case 5917
                Return "Kelsterbach"
            Case 5918
                Return "Neu-Isenburg"
            Case 5919
                Return "Seligenstadt"
            Case 5920
                Return "Alzenau i.UFr."
            Case 5921
                Return "Schöllkrippen"
            Case 5922
                Return "Frammersbach"
            Case 5923
                Return "Rieneck"
            Case 5924
                Return "Gemünden a.Main"
            Case 5925
                Return "Gauaschach"
            Case 5926
                Return "Geldersheim"
            Case 5927
                Return "Schweinfurt"
            Case 5928
                Return "Obertheres"
            Case 5929
                Return "Haßfurt"
            Case 5930
                Return "Ebern"
            Case 5931
                Return "Ebensfeld"
            Case 5932
                Return "Uetzing"
            Case 5933
                Return "Weismain"
            Case 5934
                Return "Thurnau"
            Case 5935
                Return "Marktschorgast"
            Case 5936
                Return "Bad Berneck i.Fichtelgeb."
            Case 5937
                Return "Fichtelberg"
            Case 5938
                Return "Marktredwitz"
            Case 5939
                Return "Waldsassen"
            Case 5940
                Return "Hatzenreuth"
            ' A StartsWith test on "Gemünd" matches this sheet and also 5019, 5924 and 6110, which
            ' begin with "Gemünden".
            Case 6002
                Return "Gemünd"
            Case 6003
                Return "Mettendorf"
            Case 6004
                Return "Oberweis"
            Case 6005
                Return "Bitburg"
            Case 6006
                Return "Landscheid"
            Case 6007
                Return "Wittlich"
            Case 6008
                Return "Bernkastel-Kues"
            Case 6009
                Return "Sohren"
            Case 6010
                Return "Kirchberg (Hunsrück)"
            Case 6011
                Return "Simmern (Hunsrück)"
            Case 6012
                Return "Stromberg"
            Case 6013
                Return "Bingen am Rhein"
            Case 6014
                Return "Ingelheim am Rhein"
            Case 6015
                Return "Mainz"
            Case 6016
                Return "Groß-Gerau"
            Case 6017
                Return "Mörfelden"
            Case 6018
                Return "Langen (Hessen)"
            Case 6019
                Return "Babenhausen"
            Case 6020
                Return "Aschaffenburg"
            Case 6021
                Return "Haibach"
            Case 6022
                Return "Rothenbuch"
            Case 6023
                Return "Lohr a.Main"
            Case 6024
                Return "Karlstadt"
            Case 6025
                Return "Arnstein"
            Case 6026
                Return "Werneck"
            Case 6027
                Return "Grettstadt"
            Case 6028
                Return "Gerolzhofen"
            Case 6029
                Return "Knetzgau"
            Case 6030
                Return "Eltmann"
            ' 6131 returns "Bamberg Süd". The two form a Nord/Süd pair 100 apart.
            Case 6031
                Return "Bamberg Nord"
            Case 6032
                Return "Scheßlitz"
            Case 6033
                Return "Hollfeld"
            Case 6034
                Return "Mistelgau"
            Case 6035
                Return "Bayreuth"
            Case 6036
                Return "Weidenberg"
            Case 6037
                Return "Ebnath"
            Case 6038
                Return "Waldershof"
            Case 6039
                Return "Mitterteich"
            Case 6040
                Return "Neualbenreuth"
            Case 6041
                Return "Mähring"
            Case 6103
                Return "Wallendorf"
            Case 6104
                Return "Bollendorf"
            Case 6105
                Return "Welschbillig"
            Case 6106
                Return "Schweich"
            Case 6107
                Return "Neumagen-Dhron"
            Case 6108
                Return "Morbach"
            Case 6109
                Return "Hottenbach"
            Case 6110
                Return "Gemünden"
            Case 6111
                Return "Pferdsfeld"
            Case 6112
                Return "Waldböckelheim"
            Case 6113
                Return "Bad Kreuznach"
            Case 6114
                Return "Wörrstadt"
            Case 6115
                Return "Undenheim"
            Case 6116
                Return "Oppenheim"
            ' 6117 and 6118 form a West/Ost pair 1 apart with no plain "Darmstadt" sheet.
            Case 6117
                Return "Darmstadt West"
            Case 6118
                Return "Darmstadt Ost"
            Case 6119
                Return "Groß-Umstadt"
            Case 6120
                Return "Obernburg a.Main"
            Case 6121
                Return "Heimbuchenthal"
            Case 6122
                Return "Bischbrunn"
            Case 6123
                Return "Marktheidenfeld"
            Case 6124
                Return "Remlingen"
            ' 6225 returns "Würzburg Süd", 100 higher.
            Case 6125
                Return "Würzburg Nord"
            Case 6126
                Return "Dettelbach"
            Case 6127
                Return "Volkach"
            Case 6128
                Return "Ebrach"
            Case 6129
                Return "Burgwindheim"
            Case 6130
                Return "Burgebrach"
            Case 6131
                Return "Bamberg Süd"
            Case 6132
                Return "Buttenheim"
            Case 6133
                Return "Muggendorf"
            Case 6134
                Return "Waischenfeld"
            Case 6135
                Return "Creußen"
            Case 6136
                Return "Kirchenlaibach"
            Case 6137
                Return "Kemnath"
            Case 6138
                Return "Erbendorf"
            Case 6139
                Return "Falkenberg"
            Case 6140
                Return "Tirschenreuth"
            Case 6141
                Return "Treppenstein"
            Case 6204
                Return "Langsur"
            ' 6206 returns "Trier-Pfalzel". Here the hyphenated name sits one column east, 1
            ' higher, not one block away.
            Case 6205
                Return "Trier"
            Case 6206
                Return "Trier-Pfalzel"
            Case 6207
                Return "Beuren (Hochwald)"
            Case 6208
                Return "Morscheid-Riedenburg"
            Case 6209
                Return "Idar-Oberstein"
            Case 6210
                Return "Kirn"
            Case 6211
                Return "Bas Sobernheim"
            Case 6212
                Return "Meisenheim"
            Case 6213
                Return "Kriegsfeld"
            Case 6214
                Return "Alzey"
            Case 6215
                Return "Gau-Odernheim"
            Case 6216
                Return "Gernsheim"
            Case 6217
                Return "Zwingenberg"
            Case 6218
                Return "Neunkirchen"
            Case 6219
                Return "Brensbach"
            Case 6220
                Return "Wörth am Main"
            Case 6221
                Return "Miltenberg"
            Case 6222
                Return "Stadtprozelten"
            Case 6223
                Return "Wertheim"
            Case 6224
                Return "Helmstadt"
            Case 6225
                Return "Würzburg Süd"
            Case 6226
                Return "Kitzingen"
            Case 6227
                Return "Iphofen"
            Case 6228
                Return "Wiesentheid"
            Case 6229
                Return "Schlüsselfeld"
            Case 6230
                Return "Höchstadt a.d.Aisch"
            Case 6231
                Return "Adelsdorf"
            Case 6232
                Return "Forchheim"
            Case 6233
                Return "Ebermannstadt"
            Case 6234
                Return "Pottenstein"
            Case 6235
                Return "Pegnitz"
            Case 6236
                Return "Eschenbach i.d.OPf."
            Case 6237
                Return "Grafenwöhr"
            Case 6238
                Return "Parkstein"
            Case 6239
                Return "Neustadt a.d.Waldnaab"
            Case 6240
                Return "Flossenbürg"
            Case 6304
                Return "Wincheringen"
            Case 6305
                Return "Saarburg"
            Case 6306
                Return "Kell am See"
            Case 6307
                Return "Hermeskeil"
            ' 6308 and 6309 use a hyphen before the direction. 7117 returns the bare "Birkenfeld",
            ' so a StartsWith test on "Birkenfeld" matches three sheets.
            Case 6308
                Return "Birkenfeld-West"
            Case 6309
                Return "Birkenfeld-Ost"
            Case 6310
                Return "Baumholder"
            Case 6311
                Return "Lauterecken"
            Case 6312
                Return "Rockenhausen"
            Case 6313
                Return "Dannenfels"
            Case 6314
                Return "Kirchheimbolanden"
            ' 6316 returns the plain "Worms", and the hyphenated name is 1 lower.
            Case 6315
                Return "Worms-Pfeddersheim"
            Case 6316
                Return "Worms"
            Case 6317
                Return "Bensheim"
            Case 6318
                Return "Lindenfels"
            Case 6319
                Return "Erbach"
            Case 6320
                Return "Michelstadt"
            Case 6321
                Return "Amorbach"
            Case 6322
                Return "Hardheim"
            ' The directions here are in parentheses, as in 4500 and 4502. Other West/Ost pairs
            ' use a space or a hyphen.
            Case 6323
                Return "Tauberbischofsheim (West)"
            Case 6324
                Return "Tauberbischofsheim (Ost)"
            Case 6325
                Return "Giebelstadt"
            Case 6326
                Return "Ochsenfurt"
            Case 6327
                Return "Markt Einersheim"
            Case 6328
                Return "Scheinfeld"
            Case 6329
                Return "Baudenbach"
            Case 6330
                Return "Uehlfeld"
            Case 6331
                Return "Röttenbach"
            ' 6432 returns "Erlangen Süd", 100 higher.
            Case 6332
                Return "Erlangen Nord"
            Case 6333
                Return "Gräfenberg"
            Case 6334
                Return "Betzenstein"
            Case 6335
                Return "Auerbach i.d.OPf."
            Case 6336
                Return "Vilseck"
            Case 6337
                Return "Kaltenbrunn"
            Case 6338
                Return "Weiden i.d.OPf."
            Case 6339
                Return "Waldthurn"
            Case 6340
                Return "Vohenstrauß"
            Case 6341
                Return "Frankenreuth"
            Case 6404
                Return "Kirf"
            Case 6405
                Return "Freudenburg"
            Case 6406
                Return "Losheim"
            Case 6407
                Return "Wadern"
            Case 6408
                Return "Nohfelden"
            Case 6409
                Return "Freisen"
            Case 6410
                Return "Kusel"
            Case 6411
                Return "Wolfstein"
            Case 6412
                Return "Otterberg"
            Case 6413
                Return "Winnweiler"
            ' 6414 and 6415 put the direction after a hyphen.
            Case 6414
                Return "Grünstadt-West"
            Case 6415
                Return "Grünstadt-Ost"
            ' Within one 2 by 2 square the suffix forms differ: 6416 uses "-Nordwest", 6417
            ' "(Nordost)", 6516 "-Südwest" and 6517 "(Südost)". A parser has to accept both forms.
            Case 6416
                Return "Mannheim-Nordwest"
            Case 6417
                Return "Mannheim (Nordost)"
            Case 6418
                Return "Weinheim"
            Case 6419
                Return "Beerfelden"
            Case 6420
                Return "Mudau-Schlossau"
            Case 6421
                Return "Buchen (Odenwald)"
            Case 6422
                Return "Walldürn"
            Case 6423
                Return "Ahorn"
            Case 6424
                Return "Lauda-Königshofen"
            Case 6425
                Return "Röttingen"
            Case 6426
                Return "Aub"
            Case 6427
                Return "Uffenheim"
            Case 6428
                Return "Bad Windsheim"
            Case 6429
                Return "Neustadt a.d.Aisch"
            Case 6430
                Return "Emskirchen"
            Case 6431
                Return "Herzogenaurach"
            Case 6432
                Return "Erlangen Süd"
            Case 6433
                Return "Lauf a.d.Pegnitz"
            Case 6434
                Return "Hersbruck"
            Case 6435
                Return "Pommelsbrunn"
            ' The place name contains a hyphen, and the direction follows a space. 6536 returns
            ' the Süd partner, 100 higher.
            Case 6436
                Return "Sulzbach-Rosenberg Nord"
            Case 6437
                Return "Hirschau"
            Case 6438
                Return "Schnaittenbach"
            Case 6439
                Return "Tännesberg"
            Case 6440
                Return "Moosbach"
            Case 6441
                Return "Eslarn"
            Case 6504
                Return "Perl"
            Case 6505
                Return "Merzig"
            Case 6506
                Return "Reimsbach"
            Case 6507
                Return "Lebach"
            Case 6508
                Return "Ottweiler"
            Case 6509
                Return "St. Wendel"
            Case 6510
                Return "Glan-Münchweiler"
            Case 6511
                Return "Landstuhl"
            Case 6512
                Return "Kaiserslautern"
            Case 6513
                Return "Hochspeyer"
            ' 6514 and 6515 put the direction after a hyphen.
            Case 6514
                Return "Bad Dürkheim-West"
            Case 6515
                Return "Bad Dürkheim-Ost"
            Case 6516
                Return "Mannheim-Südwest"
            Case 6517
                Return "Mannheim (Südost)"
            ' 6618 returns "Heidelberg (Süd)", 100 higher.
            Case 6518
                Return "Heidelberg (Nord)"
            Case 6519
                Return "Eberbach"
            Case 6520
                Return "Waldbrunn"
            Case 6521
                Return "Limbach"
            Case 6522
                Return "Adelsheim"
            Case 6523
                Return "Boxberg"
            Case 6524
                Return "Bad Mergentheim"
            Case 6525
                Return "Weikersheim"
            Case 6526
                Return "Creglingen"
            Case 6527
                Return "Burgbernheim"
            Case 6528
                Return "Marktbergel"
            Case 6529
                Return "Markt Erlbach"
            Case 6530
                Return "Langenzenn"
            Case 6531
                Return "Fürth"
            Case 6532
                Return "Nürnberg"
            Case 6533
                Return "Röthenbach a.d.Pegnitz"
            Case 6534
                Return "Happurg"
            Case 6535
                Return "Alfeld"
            Case 6536
                Return "Sulzbach-Rosenberg Süd"
            Case 6537
                Return "Amberg"
            Case 6538
                Return "Schmidgaden"
            Case 6539
                Return "Nabburg"
            Case 6540
                Return "Oberviechtach"
            Case 6541
                Return "Tiefenbach"
            Case 6542
                Return "Untergrafenried"
            Case 6605
                Return "Hemmersdorf"
            Case 6606
                Return "Saarlouis"
            Case 6607
                Return "Heusweiler"
            Case 6608
                Return "Illingen"
            ' "Neunkirchen" is also returned for 6218.
            Case 6609
                Return "Neunkirchen"
            Case 6610
                Return "Homburg"
            Case 6611
                Return "Hermersberg"
            Case 6612
                Return "Trippstadt"
            Case 6613
                Return "Elmstein"
            Case 6614
                Return "Neustadt a.d.W."
            Case 6615
                Return "Haßloch"
            Case 6616
                Return "Speyer"
            Case 6617
                Return "Schwetzingen"
            Case 6618
                Return "Heidelberg (Süd)"
            ' 3732 returns "Helmstedt", which this name begins with. A StartsWith test matches
            ' both sheets.
            Case 6619
                Return "Helmstedt-Bargen"
            Case 6620
                Return "Mosbach"
            Case 6621
                Return "Billigheim"
            Case 6622
                Return "Möckmühl"
            Case 6623
                Return "Ingelfingen"
            Case 6624
                Return "Mulfingen"
            Case 6625
                Return "Schrozberg (West)"
            Case 6626
                Return "Schrozberg (Ost)"
            Case 6627
                Return "Rothenburg ob der Tauber"
            Case 6628
                Return "Leutershausen"
            ' 6729 returns "Ansbach Süd", 100 higher.
            Case 6629
                Return "Ansbach Nord"
            Case 6630
                Return "Heilsbronn"
            Case 6631
                Return "Roßtal"
            Case 6632
                Return "Schwabach"
            Case 6633
                Return "Feucht"
            Case 6634
                Return "Altdorf b.Nürnberg"
            Case 6635
                Return "Lauterhofen"
            Case 6636
                Return "Kastl"
            Case 6637
                Return "Rieden"
            Case 6638
                Return "Schwandorf"
            Case 6639
                Return "Wackersdorf"
            Case 6640
                Return "Neunburg vorm Wald"
            Case 6641
                Return "Rötz"
            Case 6642
                Return "Waldmünchen"
            Case 6643
                Return "Furth im Wald"
            Case 6705
                Return "Ittersdorf"
            Case 6706
                Return "Ludweilerwarndt"
            Case 6707
                Return "Saarbrücken"
            Case 6708
                Return "St. Johann"
            Case 6709
                Return "Blieskastel"
            Case 6710
                Return "Zweibrücken"
            ' 6811 returns "Pirmasens-Süd", 100 higher. Both put the direction after a hyphen.
            Case 6711
                Return "Pirmasens-Nord"
            Case 6712
                Return "Merzalben"
            Case 6713
                Return "Annweiler am Trifels"
            Case 6714
                Return "Edenkoben"
            Case 6715
                Return "Zeiskam"
            Case 6716
                Return "Germersheim"
            Case 6717
                Return "Waghäusel"
            Case 6718
                Return "Wiesloch"
            Case 6719
                Return "Sinsheim"
            Case 6720
                Return "Bad Rappenau"
            Case 6721
                Return "Bad Friedrichshall"
            Case 6722
                Return "Hardthausen am Kocher"
            Case 6723
                Return "Öhringen"
            Case 6724
                Return "Künzelsau"
            Case 6725
                Return "Gerabronn"
            Case 6726
                Return "Rot am See"
            Case 6727
                Return "Schillingsfürst"
            Case 6728
                Return "Herrieden"
            Case 6729
                Return "Ansbach Süd"
            Case 6730
                Return "Windsbach"
            Case 6731
                Return "Abenberg"
            Case 6732
                Return "Roth"
            Case 6733
                Return "Allersberg"
            Case 6734
                Return "Neumarkt i.d.OPf."
            Case 6735
                Return "Deining"
            Case 6736
                Return "Velburg"
            Case 6737
                Return "Schmidmühlen"
            Case 6738
                Return "Burglengenfeld"
            Case 6739
                Return "Bruck i.d.OPf."
            Case 6740
                Return "Neukirchen-Balbini"
            ' 6741 and 6742 form a West/Ost pair with no plain "Cham" sheet.
            Case 6741
                Return "Cham West"
            Case 6742
                Return "Cham Ost"
            Case 6743
                Return "Neukirchen b.Hl.Blut"
            Case 6744
                Return "Rittsteig"
            Case 6806
                Return "Lauterbach im Warndt"
            Case 6807
                Return "Emmersweiler"
            Case 6808
                Return "Kleinblittersdorf"
            Case 6809
                Return "Gersheim"
            Case 6810
                Return "Hornbach"
            Case 6811
                Return "Pirmasens-Süd"
            Case 6812
                Return "Dahn"
            Case 6813
                Return "Bad Bergzabern"
            Case 6814
                Return "Landau in der Pfalz"
            Case 6815
                Return "Herxheim bei Landau"
            Case 6816
                Return "Graben-Neudorf"
            Case 6817
                Return "Bruchsal"
            Case 6818
                Return "Kraichtal"
            Case 6819
                Return "Eppingen"
            Case 6820
                Return "Schwaigern"
            Case 6821
                Return "Heilbronn"
            Case 6822
                Return "Obersulm"
            Case 6823
                Return "Pfedelbach"
            Case 6824
                Return "Schwäbisch Hall"
            Case 6825
                Return "Ilshofen"
            Case 6826
                Return "Crailsheim"
            Case 6827
                Return "Feuchtwangen West"
            Case 6828
                Return "Feuchtwangen Ost"
            Case 6829
                Return "Ornbau"
            Case 6830
                Return "Gunzenhausen"
            Case 6831
                Return "Spalt"
            Case 6832
                Return "Heideck"
            Case 6833
                Return "Hilpoltstein"
            Case 6834
                Return "Berching"
            Case 6835
                Return "Wissing"
            Case 6836
                Return "Parsberg"
            Case 6837
                Return "Kallmünz"
            Case 6838
                Return "Regenstauf"
            Case 6839
                Return "Nittenau"
            Case 6840
                Return "Reichenbach"
            Case 6841
                Return "Roding"
            Case 6842
                Return "Miltach"
            Case 6843
                Return "Kötzting"
            Case 6844
                Return "Lam"
            Case 6845
                Return "Bayerisch Eisenstein"
            ' 6911 starts the 69xx block at column 11, five columns further east than the 68xx
            ' block started (6806).
            Case 6911
                Return "Ludwigswinkel"
            Case 6912
                Return "Fischbach bei Dahn"
            Case 6913
                Return "Oberotterbach"
            Case 6914
                Return "Schaidt"
            Case 6915
                Return "Wörth am Rhein"
            ' 7016 returns "Karlsruhe (Süd)", 100 higher.
            Case 6916
                Return "Karlsruhe (Nord)"
            Case 6917
                Return "Weingarten (Baden)"
            Case 6918
                Return "Bretten"
            Case 6919
                Return "Gülingen"
            Case 6920
                Return "Brackenheim"
            Case 6921
                Return "Großbottwar"
            Case 6922
                Return "Wüstenrot"
            Case 6923
                Return "Sulzbach an der Murr"
            Case 6924
                Return "Gaildorf"
            Case 6925
                Return "Obersontheim"
            Case 6926
                Return "Stimpfach"
            Case 6927
                Return "Dinkelsbühl"
            Case 6928
                Return "Weiltingen"
            Case 6929
                Return "Wassertrüdingen"
            ' 7326 returns "Heidenheim an der Brenz". A StartsWith test on "Heidenheim" matches
            ' both.
            Case 6930
                Return "Heidenheim"
            Case 6931
                Return "Weißenburg i.Bay."
            Case 6932
                Return "Nennslingen"
            Case 6933
                Return "Thalmässing"
            Case 6934
                Return "Beilngries"
            Case 6935
                Return "Dietfurt a.d.Altmühl"
            Case 6936
                Return "Hemau"
            Case 6937
                Return "Laaber"
            Case 6938
                Return "Regensburg"
            Case 6939
                Return "Donaustauf"
            Case 6940
                Return "Wörth a.d.Donau"
            Case 6941
                Return "Stallwang"
            Case 6942
                Return "Sankt Englmar"
            Case 6943
                Return "Viechtach"
            Case 6944
                Return "Bodenmais"
            Case 6945
                Return "Zwiesel"
            Case 6946
                Return "Hirschbach"
            Case 7014
                Return "Scheibenhardt"
            Case 7015
                Return "Rheinstetten"
            Case 7016
                Return "Karlsruhe (Süd)"
            Case 7017
                Return "Pfinztal"
            ' 7118 returns "Pforzheim (Süd)", 100 higher.
            Case 7018
                Return "Pforzheim (Nord)"
            Case 7019
                Return "Mühlacker"
            Case 7020
                Return "Bietigheim-Bissingen"
            Case 7021
                Return "Marbach am Neckar"
            Case 7022
                Return "Backnang"
            Case 7023
                Return "Murrhardt"
            Case 7024
                Return "Geschwend"
            Case 7025
                Return "Sulzbach-Laufen"
            ' The direction follows a parenthesised qualifier, as in 2832.
            Case 7026
                Return "Ellwangen (Jagst) West"
            Case 7027
                Return "Ellwangen (Jagst) Ost"
            Case 7028
                Return "Unterschneidheim"
            Case 7029
                Return "Oettingen i.Bay."
            Case 7030
                Return "Wolferstadt"
            Case 7031
                Return "Treuchtlingen"
            Case 7032
                Return "Bieswang"
            Case 7033
                Return "Titting"
            Case 7034
                Return "Kipfenberg"
            Case 7035
                Return "Schamhaupten"
            Case 7036
                Return "Riedenburg"
            Case 7037
                Return "Kelheim"
            Case 7038
                Return "Bad Abbach"
            Case 7039
                Return "Mintraching"
            Case 7040
                Return "Pfatter"
            ' 4011 returns "Muenster" and 3026 "Munster". All three strings differ, so an equality
            ' test never matches more than one of them.
            Case 7041
                Return "Münster"
            Case 7042
                Return "Bogen"
            Case 7043
                Return "Ruhmannsfelden"
            Case 7044
                Return "Regen"
            Case 7045
                Return "Frauenau"
            Case 7046
                Return "Spiegelau"
            Case 7047
                Return "Finsterau"
            Case 7114
                Return "Iffezheim"
            Case 7115
                Return "Rastatt"
            Case 7116
                Return "Malsch"
            Case 7117
                Return "Birkenfeld"
            Case 7118
                Return "Pforzheim (Süd)"
            Case 7119
                Return "Rutesheim"
            Case 7120
                Return "Suttgart (Nordwest)"
            Case 7121
                Return "Stuttgart (Nordost)"
            Case 7122
                Return "Winnenden"
            Case 7123
                Return "Schorndorf"
            ' 7224 returns the Süd partner, 100 higher.
            Case 7124
                Return "Schwäbisch Gmünd (Nord)"
            Case 7125
                Return "Mögglingen"
            Case 7126
                Return "Aalen"
            Case 7127
                Return "Westhausen"
            Case 7128
                Return "Nördlingen"
            Case 7129
                Return "Deiningen"
            Case 7130
                Return "Wemding"
            Case 7131
                Return "Monheim"
            Case 7132
                Return "Dollnstein"
            Case 7133
                Return "Eichstätt"
            Case 7134
                Return "Gaimersheim"
            Case 7135
                Return "Kösching"
            Case 7136
                Return "Neustadt a.d.Donau"
            Case 7137
                Return "Abensberg"
            Case 7138
                Return "Langquaid"
            Case 7139
                Return "Aufhausen"
            Case 7140
                Return "Geiselhöring"
            Case 7141
                Return "Straubing"
            Case 7142
                Return "Straßkirchen"
            Case 7143
                Return "Deggendorf"
            Case 7144
                Return "Lalling"
            Case 7145
                Return "Schöfweg"
            Case 7146
                Return "Grafenau"
            Case 7147
                Return "Freyung"
            Case 7148
                Return "Bischofsreut"
            Case 7213
                Return "Lichtenau-Scherzheim"
            Case 7214
                Return "Sinzheim"
            Case 7215
                Return "Baden-Baden"
            Case 7216
                Return "Gernsbach"
            Case 7217
                Return "Bad Wildbad"
            Case 7218
                Return "Calw"
            Case 7219
                Return "Weil der Stadt"
            Case 7220
                Return "Stuttgart (Südwest)"
            Case 7221
                Return "Stuttgart (Südost)"
            Case 7222
                Return "Plochingen"
            Case 7223
                Return "Göppingen"
            Case 7224
                Return "Schwäbisch Gmünd (Süd)"
            Case 7225
                Return "Heubach"
            Case 7226
                Return "Oberkochen"
            ' 7227 and 7228 form a West/Ost pair with no plain sheet.
            Case 7227
                Return "Neresheim (West)"
            Case 7228
                Return "Neresheim (Ost)"
            Case 7229
                Return "Bissingen"
            Case 7230
                Return "Donauwörth"
            Case 7231
                Return "Genderkingen"
            ' 7332 returns "Burgheim Süd", 100 higher.
            Case 7232
                Return "Burgheim Nord"
            Case 7233
                Return "Neuburg a.d.Donau"
            Case 7234
                Return "Ingolstadt"
            Case 7235
                Return "Vohburg a.d.Donau"
            Case 7236
                Return "Münchsmünster"
            Case 7237
                Return "Siegenburg"
            Case 7238
                Return "Rottenburg a.d.Laaber"
            Case 7239
                Return "Mallersdorf"
            Case 7240
                Return "Mengkofen"
            Case 7241
                Return "Pilsting"
            Case 7242
                Return "Wallersdorf"
            Case 7243
                Return "Plattling"
            Case 7244
                Return "Osterhofen"
            Case 7245
                Return "Schöllnach"
            Case 7246
                Return "Tittling"
            Case 7247
                Return "Waldkirchen"
            Case 7248
                Return "Jandelsbrunn"
            Case 7312
                Return "Rheinau"
            ' 7312 and 7313 both return "Rheinau", giving two neighbouring sheets one name.
            Case 7313
                Return "Rheinau"
            Case 7314
                Return "Bühl"
            Case 7315
                Return "Bühlertal"
            Case 7316
                Return "Forbach"
            Case 7317
                Return "Neuweiler"
            ' "Wildberg" is also returned for 3141.
            Case 7318
                Return "Wildberg"
            Case 7319
                Return "Gärtringen"
            Case 7320
                Return "Böblingen"
            Case 7321
                Return "Filderstadt"
            Case 7322
                Return "Kirchheim u. Teck"
            Case 7323
                Return "Weilheim an der Teck"
            ' 7718 returns the bare "Geislingen". A StartsWith test on "Geislingen" matches three
            ' sheets.
            Case 7324
                Return "Geislingen an der Steige (West)"
            Case 7325
                Return "Geislingen an der Steige (Ost)"
            Case 7326
                Return "Heidenheim an der Brenz"
            Case 7327
                Return "Giengen an der Brenz"
            Case 7328
                Return "Wittislingen"
            Case 7329
                Return "Höchstädt a.d.Donau"
            Case 7330
                Return "Mertingen"
            Case 7331
                Return "Rain"
            Case 7332
                Return "Burgheim Süd"
            Case 7333
                Return "Karlshuld"
            Case 7334
                Return "Reichertshofen"
            Case 7335
                Return "Geisenfeld"
            Case 7336
                Return "Mainburg"
            Case 7337
                Return "Pfeffenhausen"
            Case 7338
                Return "Hohenthann"
            Case 7339
                Return "Ergoldsbach"
            ' 7340 and 7341 form a West/Ost pair with no plain sheet.
            Case 7340
                Return "Dingolfing West"
            Case 7341
                Return "Dingolfing Ost"
            Case 7342
                Return "Landau a.d.Isar"
            Case 7343
                Return "Eichendorf"
            Case 7344
                Return "Pleinting"
            Case 7345
                Return "Vilshofen"
            Case 7346
                Return "Hutthurm"
            Case 7347
                Return "Hauzenberg"
            Case 7348
                Return "Wegscheid"
            Case 7412
                Return "Kehl"
            ' 7412 and 7413 both return "Kehl".
            Case 7413
                Return "Kehl"
            Case 7414
                Return "Oberkirch"
            Case 7415
                Return "Seebach"
            Case 7416
                Return "Baiersbronn"
            Case 7417
                Return "Altensteig"
            Case 7418
                Return "Nagold"
            Case 7419
                Return "Herrenberg"
            Case 7420
                Return "Tübingen"
            Case 7421
                Return "Metzingen"
            Case 7422
                Return "Lenningen"
            Case 7423
                Return "Wiesensteig"
            Case 7424
                Return "Deggingen"
            Case 7425
                Return "Lonsee"
            Case 7426
                Return "Langenau"
            Case 7427
                Return "Sontheim an der Brenz"
            ' 7428 and 7429 form a West/Ost pair with no plain sheet.
            Case 7428
                Return "Dillingen a.d.Donau West"
            Case 7429
                Return "Dillingen a.d.Donau Ost"
            Case 7430
                Return "Wertingen"
            Case 7431
                Return "Thierhaupten"
            Case 7432
                Return "Pöttmes"
            Case 7433
                Return "Schrobenhausen"
            Case 7434
                Return "Hohenwart"
            Case 7435
                Return "Pfaffenhofen a.d.Ilm"
            Case 7436
                Return "Au i.d.Hallertau"
            Case 7437
                Return "Bruckberg"
            ' 7438 and 7439 form a West/Ost pair with no plain sheet.
            Case 7438
                Return "Landshut West"
            Case 7439
                Return "Landshut Ost"
            Case 7440
                Return "Aham"
            Case 7441
                Return "Frontenhausen"
            Case 7442
                Return "Arnstorf"
            Case 7443
                Return "Roßbach"
            Case 7444
                Return "Aidenbach"
            Case 7445
                Return "Ortenburg"
            Case 7446
                Return "Passau"
            Case 7447
                Return "Obernzell"
            Case 7448
                Return "Untergriesbach"
            Case 7512
                Return "Neuried"
            Case 7513
                Return "Offenburg"
            Case 7514
                Return "Gengenbach"
            Case 7515
                Return "Oppenau"
            Case 7516
                Return "Freudenstadt"
            Case 7517
                Return "Dornstetten"
            Case 7518
                Return "Horb am Neckar"
            Case 7519
                Return "Rottenburg am Neckar"
            Case 7520
                Return "Mössingen"
            Case 7521
                Return "Reutlingen"
            Case 7522
                Return "Bad Urach"
            Case 7523
                Return "Münsingen"
            Case 7524
                Return "Blaubeuren"
            ' 7525 puts "Nordwest" in parentheses, while 7526 writes "Nordost" after a space. The
            ' suffix form differs within the one square.
            Case 7525
                Return "Ulm (Nordwest)"
            Case 7526
                Return "Ulm Nordost"
            Case 7527
                Return "Günzburg"
            Case 7528
                Return "Burgau"
            Case 7529
                Return "Zusmarshausen"
            Case 7530
                Return "Gablingen"
            Case 7531
                Return "Gersthofen"
            Case 7532
                Return "Aichach"
            Case 7533
                Return "Kühbach"
            Case 7534
                Return "Petershausen"
            Case 7535
                Return "Allershausen"
            ' 7636 returns "Freising Süd", 100 higher.
            Case 7536
                Return "Freising Nord"
            Case 7537
                Return "Moosburg a.d.Isar"
            Case 7538
                Return "Buch a.Erlbach"
            Case 7539
                Return "Geisenhausen"
            Case 7540
                Return "Vilsbiburg"
            Case 7541
                Return "Gangkofen"
            Case 7542
                Return "Eggenfelden"
            Case 7543
                Return "Pfarrkirchen"
            Case 7544
                Return "Bad Birnbach"
            Case 7545
                Return "Bad Griesbach i.Rottal"
            Case 7546
                Return "Neuhaus a.Inn"
            ' 7612 and 7613 put the direction in parentheses after a hyphenated name.
            Case 7612
                Return "Lahr-Schwarzwald (West)"
            Case 7613
                Return "Lahr-Schwarzwald (Ost)"
            Case 7614
                Return "Zell am Harmersbach"
            Case 7615
                Return "Wolfach"
            Case 7616
                Return "Alpirsbach"
            Case 7617
                Return "Sulz am Neckar"
            Case 7618
                Return "Haigerloch"
            Case 7619
                Return "Hechingen"
            Case 7620
                Return "Jungingen"
            Case 7621
                Return "Trochtelfingen"
            Case 7622
                Return "Hohenstein"
            Case 7623
                Return "Mehrstetten"
            Case 7624
                Return "Schelklingen"
            Case 7625
                Return "Ulm (Südwest)"
            ' An extra name follows the direction in parentheses here, the reverse of the order in
            ' 2832.
            Case 7626
                Return "Ulm Südost (Neu-Ulm)"
            Case 7627
                Return "Ichenhausen"
            Case 7628
                Return "Jettingen"
            Case 7629
                Return "Dinkelscherben"
            Case 7630
                Return "Westheim b.Augsburg"
            Case 7631
                Return "Augsburg"
            Case 7632
                Return "Dasing"
            Case 7633
                Return "Altomünster"
            Case 7634
                Return "Markt Indersdorf"
            Case 7635
                Return "Haimhausen"
            Case 7636
                Return "Freising Süd"
            Case 7637
                Return "Erding"
            Case 7638
                Return "Taufkirchen (Vils)"
            Case 7639
                Return "Velden"
            Case 7640
                Return "Egglkofen"
            Case 7641
                Return "Neumarkt-Sankt Veit"
            Case 7642
                Return "Wurmannsquick"
            Case 7643
                Return "Tann"
            Case 7644
                Return "Triftern"
            Case 7645
                Return "Rotthalmünster"
            Case 7646
                Return "Würding"
            Case 7711
                Return "Ettenheim"
            ' 7711 and 7712 both return "Ettenheim".
            Case 7712
                Return "Ettenheim"
            Case 7713
                Return "Schuttertal"
            Case 7714
                Return "Haslach im Kinzigtal"
            Case 7715
                Return "Hornberg"
            Case 7716
                Return "Schramberg"
            Case 7717
                Return "Oberndorf am Neckar"
            Case 7718
                Return "Geislingen"
            Case 7719
                Return "Balingen"
            Case 7720
                Return "Albstadt"
            Case 7721
                Return "Gammertingen"
            Case 7722
                Return "Zwiefalten"
            Case 7723
                Return "Munderkingen"
            Case 7724
                Return "Ehingen (Donau)"
            Case 7725
                Return "Laupheim"
            Case 7726
                Return "Illertissen"
            Case 7727
                Return "Buch"
            Case 7728
                Return "Krumbach (Schwaben)"
            Case 7729
                Return "Ziemetshausen"
            Case 7730
                Return "Großaitingen"
            Case 7731
                Return "Mering"
            Case 7732
                Return "Mammendorf"
            Case 7733
                Return "Maisach"
            Case 7734
                Return "Dachau"
            Case 7735
                Return "Oberschleißheim"
            Case 7736
                Return "Ismaning"
            Case 7737
                Return "Altenerding"
            Case 7738
                Return "Dorfen"
            Case 7739
                Return "Schwindegg"
            Case 7740
                Return "Ampfing"
            Case 7741
                Return "Mühldorf a.Inn"
            Case 7742
                Return "Altötting"
            Case 7743
                Return "Marktl"
            Case 7744
                Return "Simbach a.Inn"
            Case 7811
                Return "Wyhl am Kaiserstuhl"
            Case 7812
                Return "Kenzingen"
            Case 7813
                Return "Emmendingen"
            Case 7814
                Return "Elzach"
            Case 7815
                Return "Triberg im Schwarzwald"
            Case 7816
                Return "St. Georgen im Schwarzwald"
            Case 7817
                Return "Rottweil"
            Case 7818
                Return "Wehingen"
            Case 7819
                Return "Meßstetten"
            Case 7820
                Return "Winterlingen"
            Case 7821
                Return "Veringenstadt"
            Case 7822
                Return "Riedlingen"
            Case 7823
                Return "Uttenweiler"
            Case 7824
                Return "Bieberach a.d.R. (Nord)"
            Case 7825
                Return "Schwendi"
            Case 7826
                Return "Kirchberg an der Iller"
            ' "Babenhausen" is also returned for 6019.
            Case 7827
                Return "Babenhausen"
            Case 7828
                Return "Kirchheim i.Schw."
            Case 7829
                Return "Ettringen"
            Case 7830
                Return "Schwabmünchen"
            Case 7831
                Return "Egling a.d.Paar"
            Case 7832
                Return "Türkenfeld"
            Case 7833
                Return "Fürstenfeldbruck"
            ' A StartsWith test on "München" matches 7834, 7835, 7836 and 7935.
            Case 7834
                Return "München-Pasing"
            Case 7835
                Return "München"
            Case 7836
                Return "München-Trudering"
            Case 7837
                Return "Markt Schwaben"
            Case 7838
                Return "Albaching"
            Case 7839
                Return "Haag i.OB"
            Case 7840
                Return "Kraiburg a.Inn"
            Case 7841
                Return "Garching a.d.Alz"
            Case 7842
                Return "Burghausen"
            Case 7911
                Return "Breisach am Rhein"
            ' The four Freiburg sheets form a 2 by 2 square: 7912 Nordwest, 7913 Nordost, 8012
            ' Südwest and 8013 Südost. Adding 1 gives the eastern neighbour and adding 100 the
            ' southern one. Stuttgart (7120, 7121, 7220, 7221), Mannheim (6416, 6417, 6516,
            ' 6517) and Ulm (7525, 7526, 7625, 7626) use the same layout.
            Case 7912
                Return "Freiburg im Breisgau (Nordwest)"
            Case 7913
                Return "Freiburg im Breisgau (Nordost)"
            Case 7914
                Return "St. Peter"
            Case 7915
                Return "Furtwangen im Schwarzwald"
            ' The name contains a hyphen, and the direction is in parentheses.
            Case 7916
                Return "Villingen-Schwenningen (West)"
            Case 7917
                Return "Villingen-Schwenningen (Ost)"
            Case 7918
                Return "Spaichingen"
            Case 7919
                Return "Mühlheim an der Donau"
            Case 7920
                Return "Leibertingen"
            Case 7921
                Return "Sigmaringen"
            Case 7922
                Return "Bad Saulgau (West)"
            Case 7923
                Return "Bad Saulgau (Ost)"
            Case 7924
                Return "Biberach a.d.R (Süd)"
            Case 7925
                Return "Ochsenhausen"
            Case 7926
                Return "Rot an der Rot"
            Case 7927
                Return "Amendingen"
            Case 7928
                Return "Mindelheim"
            Case 7929
                Return "Bad Wörishofen"
            Case 7930
                Return "Buchloe"
            Case 7931
                Return "Landsberg am Lech"
            Case 7932
                Return "Utting am Ammersee"
            Case 7933
                Return "Weßling"
            ' 8034 returns "Starnberg Süd", 100 higher.
            Case 7934
                Return "Starnberg Nord"
            Case 7935
                Return "München-Solln"
            Case 7936
                Return "Zorneding"
            Case 7937
                Return "Grafing b.München"
            Case 7938
                Return "Steinhöring"
            Case 7939
                Return "Wasserburg a.Inn"
            Case 7940
                Return "Obing"
            Case 7941
                Return "Trostberg"
            Case 7942
                Return "Tittmoning"
            Case 8011
                Return "Hartheim"
            Case 8012
                Return "Freiburg im Breisgau (Südwest)"
            Case 8013
                Return "Freiburg im Breisgau (Südost)"
            Case 8014
                Return "Hinterzarten"
            Case 8015
                Return "Titisee-Neustadt"
            Case 8016
                Return "Donaueschingen"
            Case 8017
                Return "Geisingen"
            Case 8018
                Return "Tuttlingen"
            Case 8019
                Return "Neuhausen ob Eck"
            Case 8020
                Return "Meßkirch"
            Case 8021
                Return "Pfullendorf"
            Case 8022
                Return "Ostrach"
            Case 8023
                Return "Aulendorf"
            Case 8024
                Return "Bad Waldsee"
            Case 8025
                Return "Bad Wurzach"
            Case 8026
                Return "Aitrach"
            Case 8027
                Return "Memmingen"
            Case 8028
                Return "Markt Rettenbach"
            Case 8029
                Return "Kaufbeuren-Neugablonz"
            Case 8030
                Return "Waal"
            Case 8031
                Return "Denklingen"
            Case 8032
                Return "Dießen a.Ammersee"
            Case 8033
                Return "Tutzing"
            Case 8034
                Return "Starnberg Süd"
            Case 8035
                Return "Sauerlach"
            Case 8036
                Return "Otterfing"
            Case 8037
                Return "Glonn"
            Case 8038
                Return "Rott a.Inn"
            Case 8039
                Return "Bad Endorf"
            Case 8040
                Return "Eggstätt"
            Case 8041
                Return "Traunreut"
            Case 8042
                Return "Waging a.See"
            Case 8043
                Return "Laufen"
            Case 8111
                Return "Müllheim"
            Case 8112
                Return "Staufen im Breisgau"
            Case 8113
                Return "Todtnau"
            Case 8114
                Return "Feldberg (Schwarzwald)"
            Case 8115
                Return "Lenzkirch"
            Case 8116
                Return "Löffingen"
            Case 8117
                Return "Blumberg"
            Case 8118
                Return "Engen"
            Case 8119
                Return "Eigeltingen"
            Case 8120
                Return "Stockach"
            Case 8121
                Return "Heilgenberg"
            Case 8122
                Return "Wilhelmsdorf"
            Case 8123
                Return "Weingarten"
            Case 8124
                Return "Wolfegg"
            Case 8125
                Return "Leutkirch im Allgäu (West)"
            Case 8126
                Return "Leutkirch im Allgäu (Ost)"
            Case 8127
                Return "Bad Grönenbach"
            Case 8128
                Return "Obergünzburg"
            ' 8029 returns "Kaufbeuren-Neugablonz", 100 lower. The hyphenated sheet lies one block
            ' above.
            Case 8129
                Return "Kaufbeuren"
            Case 8130
                Return "Bidingen"
            Case 8131
                Return "Schongau"
            Case 8132
                Return "Weilheim i.OB"
            Case 8133
                Return "Seeshaupt"
            Case 8134
                Return "Königsdorf"
            Case 8135
                Return "Sachsenkam"
            Case 8136
                Return "Holzkirchen"
            Case 8137
                Return "Bruckmühl"
            Case 8138
                Return "Rosenheim"
            Case 8139
                Return "Stephanskirchen"
            Case 8140
                Return "Prien a.Chiemsee"
            Case 8141
                Return "Traunstein"
            Case 8142
                Return "Teisendorf"
            Case 8143
                Return "Freilassing"
            Case 8211
                Return "Kandern"
            Case 8212
                Return "Malsburg-Marzell"
            Case 8213
                Return "Zell im Wiesental"
            Case 8214
                Return "St. Blasien"
            Case 8215
                Return "Ühlingen-Birkendorf"
            Case 8216
                Return "Stühlingen"
            Case 8217
                Return "Tengenwiechs a. R"
            Case 8218
                Return "Gottmadingen"
            Case 8219
                Return "Singen (Hohentwiel)"
            ' The name begins with Ü, so an ordinal sort places it after the ASCII-initial names.
            Case 8220
                Return "Überlingen (West)"
            Case 8221
                Return "Überlingen (Ost)"
            Case 8222
                Return "Markdorf"
            Case 8223
                Return "Ravensburg"
            Case 8224
                Return "Vogt"
            Case 8225
                Return "Kißlogg"
            ' 8326 returns "Isny im Allgäu Süd" without parentheses. The two halves of the pair
            ' use different suffix forms.
            Case 8226
                Return "Isny im Allgäu (Nord)"
            Case 8227
                Return "Kempten (Allgäu)"
            Case 8228
                Return "Wildpoldsried"
            Case 8229
                Return "Marktoberdorf"
            Case 8230
                Return "Lechbruck"
            Case 8231
                Return "Peiting"
            Case 8232
                Return "Uffing a.Staffelsee"
            Case 8233
                Return "Iffeldorf"
            Case 8234
                Return "Penzberg"
            Case 8235
                Return "Bad Tölz"
            Case 8236
                Return "Tegernsee"
            Case 8237
                Return "Miesbach"
            Case 8238
                Return "Neubeuern"
            Case 8239
                Return "Aschau i.Chiemgau"
            Case 8240
                Return "Marquartstein"
            Case 8241
                Return "Ruhpolding"
            Case 8242
                Return "Inzell"
            Case 8243
                Return "Bad Reichenhall"
            Case 8311
                Return "Lörrach"
            Case 8312
                Return "Schopfheim"
            Case 8313
                Return "Wehr"
            Case 8314
                Return "Görwihl"
            Case 8315
                Return "Waldshut-Tiengen"
            Case 8316
                Return "Klettgau"
            Case 8317
                Return "Jestetten"
            Case 8318
                Return "Gailingen a. Hochrhein"
            Case 8319
                Return "Öhningen"
            Case 8320
                Return "Konstanz (West)"
            Case 8321
                Return "Konstanz (Ost)"
            Case 8322
                Return "Friedrichshafen"
            Case 8323
                Return "Tettnang"
            ' Only the West half of this pair has parentheses; 8325 writes "Ost" after a space.
            Case 8324
                Return "Wangen im Allgäu (West)"
            Case 8325
                Return "Wangen im Allgäu Ost"
            Case 8326
                Return "Isny im Allgäu Süd"
            Case 8327
                Return "Buchenberg"
            Case 8328
                Return "Nesselwang West"
            Case 8329
                Return "Nesselwang Ost"
            Case 8330
                Return "Roßhaupten"
            Case 8331
                Return "Bad Bayersoien"
            Case 8332
                Return "Unterammergau"
            Case 8333
                Return "Murnau a.Staffelsee"
            Case 8334
                Return "Kochel a.See"
            Case 8335
                Return "Lenggries"
            Case 8336
                Return "Rottach-Egern"
            Case 8337
                Return "Josefsthal"
            Case 8338
                Return "Bayrischzell"
            Case 8339
                Return "Oberaudorf"
            Case 8340
                Return "Reit im Winkl"
            Case 8341
                Return "Seegatterl"
            Case 8342
                Return "Schneizlreuth"
            Case 8343
                Return "Berchtesgaden West"
            ' 8344 ends the 83xx block at column 44.
            Case 8344
                Return "Berchtesgaden Ost"
            ' 8411 starts the 84xx block. That block has three runs: 8411 to 8417, 8423 to 8435
            ' and 8442 to 8444.
            Case 8411
                Return "Weil am Rhein"
            Case 8412
                Return "Rheinfelden (Baden)"
            Case 8413
                Return "Bad Säckingen"
            ' 8414 returns an empty name although its neighbours 8413 and 8415 both return
            ' names; the result equals that of Case Else.
            Case 8414
                Return ""
            Case 8415
                Return "Küssaberg-Dangstetten"
            Case 8416
                Return "Hohentengen a. Hochrhein"
            ' "Jestetten" is also returned for 8317.
            Case 8417
                Return "Jestetten"
            ' After 8417 the table continues at 8423, so 8418 to 8422 return "".
            Case 8423
                Return "Kressbronn am Bodensee"
            Case 8424
                Return "Lindau (Bodensee)"
            Case 8425
                Return "Weiler-Simmerberg"
            Case 8426
                Return "Oberstaufen"
            Case 8427
                Return "Immenstadt i.Allgäu"
            Case 8428
                Return "Hindelang"
            Case 8429
                Return "Pfronten"
            Case 8430
                Return "Füssen"
            Case 8431
                Return "Linderhof"
            Case 8432
                Return "Oberammergau"
            Case 8433
                Return "Eschenlohe"
            Case 8434
                Return "Vorderriß"
            Case 8435
                Return "Fall"
            ' 8436 to 8441 are not listed and return "".
            Case 8442
                Return "Hirschbichl"
            Case 8443
                Return "Königssee"
            ' 8444 ends the 84xx block, and the next Case is 8526.
            Case 8444
                Return "Hoher Göll"
            ' The 85xx block has three runs: 8526 to 8528, 8531 to 8534 and 8543 alone. 8529, 8530
            ' and 8535 to 8542 return "".
            Case 8526
                Return "Balderschwang"
            Case 8527
                Return "Oberstdorf"
            Case 8528
                Return "Hinterstein"
            Case 8531
                Return "Zugspitze"
            Case 8532
                Return "Garmisch-Partenkirchen"
            Case 8533
                Return "Mittenwald"
            ' The name starts with a lower-case abbreviation. An ordinal sort puts it after every
            ' capitalised name, as it also does for "nördliches" and "östlich".
            Case 8534
                Return "stl.Karwendelspitze"
            Case 8543
                Return "Funtensee"
            ' The 86xx block has only three cases, 8626 to 8628. The table then jumps to 8727.
            Case 8626
                Return "Hoher Ifen"
            Case 8627
                Return "Einödsbach"
            Case 8628
                Return "Hochvogel"
            ' This is the highest number in the table, so every larger value returns "".
            Case 8727
                Return "Biberkopf"

            ' Every number not listed above ends here. That includes 0, negative values,
            ' numbers above 8727, and gaps inside a block such as 2018, 2407 or 8420. The four
            ' listed sheets 2852, 2952, 3806 and 8414 return the same empty string, so an
            ' empty result does not tell whether the number was listed.
            Case Else
                Return ""
        End Select
    End Function

End Class
