' Resets and loads the program's global state at start-up. Lookup tables for weekday names, grade
' labels, colours and full-width letters are filled. The class, lesson, room, teacher, session and
' choice tables are shrunk to two-element arrays with a blank element 0, and the work arrays are
' reallocated. View layout values, display flags, print options and Obi options are then read from
' the application's registry section through GetSetting, and a few missing values are derived and
' written back with SaveSetting. The Obi slot numbering reads gintKihon, gintDay and gintHour, so
' those must already hold the timetable shape, and the routine ends by building a cursor from an
' embedded icon.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports Microsoft.Win32

Imports System.Drawing
Imports System.Windows.Forms


Imports System.Security.Cryptography

Partial Module MainAndSub


	Public Sub subInitTBL()

		' Any failing statement is skipped and the routine carries on, for example a registry
		' string that cannot be converted to the target field's type, so that field keeps whatever
		' it held before.
		On Error Resume Next

		gintKihon.Initialize()
		gintMASK.Initialize()
		TenaWK1.Initialize()
		Tenawk2.Initialize()
		TenaARI.Initialize()


		PBrush = Brushes.Black
		PPen = New Pen(PBrush)


		' Indices 0–6 run from Sunday to Saturday and 7–14 repeat the cycle, so a day index up to
		' 14 can be looked up without reducing it modulo 7.
		gstrYOUBI(0) = "日曜日"
		gstrYOUBI(1) = "月曜日"
		gstrYOUBI(2) = "火曜日"
		gstrYOUBI(3) = "水曜日"
		gstrYOUBI(4) = "木曜日"
		gstrYOUBI(5) = "金曜日"
		gstrYOUBI(6) = "土曜日"
		gstrYOUBI(7) = "日曜日"
		gstrYOUBI(8) = "月曜日"
		gstrYOUBI(9) = "火曜日"
		gstrYOUBI(10) = "水曜日"
		gstrYOUBI(11) = "木曜日"
		gstrYOUBI(12) = "金曜日"
		gstrYOUBI(13) = "土曜日"
		gstrYOUBI(14) = "日曜日"


		' Index 0 is blank, which leaves 1–19 as the usable grade labels.
		YearNames(0) = ""
		YearNames(1) = "１年"
		YearNames(2) = "２年"
		YearNames(3) = "３年"
		YearNames(4) = "４年"
		YearNames(5) = "５年"
		YearNames(6) = "６年"
		YearNames(7) = "中１年"
		YearNames(8) = "中２年"
		YearNames(9) = "中３年"
		YearNames(10) = "高１年"
		YearNames(11) = "高２年"
		YearNames(12) = "高３年"
		YearNames(13) = "高４年"
		YearNames(14) = "短１年"
		YearNames(15) = "短２年"
		YearNames(16) = "ほか"
		YearNames(17) = "７年"
		YearNames(18) = "８年"
		YearNames(19) = "９年"


		' RGB packs red + green*256 + blue*65536, so RGB(0, 128, 255) is 16744448. Entry 0 is
		' black, and the table covers the same 0–19 index range as YearNames.
		glngNENColor(0) = 0
		glngNENColor(1) = RGB(0, 128, 255)
		glngNENColor(2) = RGB(255, 0, 128)
		glngNENColor(3) = RGB(0, 128, 0)
		glngNENColor(4) = RGB(128, 0, 255)
		glngNENColor(5) = RGB(255, 0, 0)
		glngNENColor(6) = RGB(0, 144, 16)

		glngNENColor(7) = RGB(0, 0, 255)
		glngNENColor(8) = RGB(192, 0, 192)
		glngNENColor(9) = RGB(0, 192, 192)
		glngNENColor(10) = RGB(128, 128, 0)
		glngNENColor(11) = RGB(0, 64, 0)
		glngNENColor(12) = RGB(192, 0, 64)
		glngNENColor(13) = RGB(0, 96, 16)

		glngNENColor(14) = RGB(255, 128, 0)
		glngNENColor(15) = RGB(0, 128, 0)
		glngNENColor(16) = RGB(128, 0, 0)

		glngNENColor(17) = RGB(0, 0, 255)
		glngNENColor(18) = RGB(192, 0, 192)
		glngNENColor(19) = RGB(0, 192, 192)

		' Entries 0–16 match glngNENColor except at 6 and 12. Entries 17–32 add further colours,
		' mostly darker ones.
		glngColorTBL(0) = 0
		glngColorTBL(1) = RGB(0, 128, 255)
		glngColorTBL(2) = RGB(255, 0, 128)
		glngColorTBL(3) = RGB(0, 128, 0)
		glngColorTBL(4) = RGB(128, 0, 255)
		glngColorTBL(5) = RGB(255, 0, 0)
		glngColorTBL(6) = RGB(0, 64, 16)

		glngColorTBL(7) = RGB(0, 0, 255)
		glngColorTBL(8) = RGB(192, 0, 192)
		glngColorTBL(9) = RGB(0, 192, 192)
		glngColorTBL(10) = RGB(128, 128, 0)
		glngColorTBL(11) = RGB(0, 64, 0)
		glngColorTBL(12) = RGB(192, 0, 48)
		glngColorTBL(13) = RGB(0, 96, 16)

		glngColorTBL(14) = RGB(255, 128, 0)
		glngColorTBL(15) = RGB(0, 128, 0)
		glngColorTBL(16) = RGB(128, 0, 0)


		glngColorTBL(17) = RGB(0, 64, 255)
		glngColorTBL(18) = RGB(255, 0, 64)
		glngColorTBL(19) = RGB(32, 64, 0)
		glngColorTBL(20) = RGB(64, 0, 255)
		glngColorTBL(21) = RGB(64, 0, 0)
		glngColorTBL(22) = RGB(0, 128, 32)

		glngColorTBL(23) = RGB(0, 0, 64)
		glngColorTBL(24) = RGB(64, 0, 64)
		glngColorTBL(25) = RGB(0, 64, 64)
		glngColorTBL(26) = RGB(64, 64, 0)
		glngColorTBL(27) = RGB(0, 32, 0)
		glngColorTBL(28) = RGB(192, 0, 32)

		glngColorTBL(29) = RGB(0, 16, 32)
		glngColorTBL(30) = RGB(255, 64, 0)
		glngColorTBL(31) = RGB(0, 32, 0)
		glngColorTBL(32) = RGB(32, 0, 0)

		' Six full-width spaces. Each enabled school-kind setting below overwrites one character
		' position from 1 to 5, and position 6 is never written here.
		SchoolFlag = "　　　　　　"


		' With Option Strict Off, the string from GetSetting is converted for the numeric
		' comparison. Only a stored value equal to 1 sets the flag, and the default 0 leaves the
		' position blank.
		If GetSetting("jalroMexT", "USER", "SYOU", 0) = 1 Then
			Mid(SchoolFlag, 1, 1) = "小"
		End If
		If GetSetting("jalroMexT", "USER", "TYUU", 0) = 1 Then
			Mid(SchoolFlag, 2, 1) = "中"
		End If
		If GetSetting("jalroMexT", "USER", "KOUK", 0) = 1 Then
			Mid(SchoolFlag, 3, 1) = "高"
		End If
		If GetSetting("jalroMexT", "USER", "TANK", 0) = 1 Then
			Mid(SchoolFlag, 4, 1) = "高専"
		End If

		If GetSetting("jalroMexT", "USER", "DAIG", 0) = 1 Then
			Mid(SchoolFlag, 5, 1) = "大"
		End If


		' Each entity table is reset the same way: its count goes to 0, its array is reallocated
		' to two elements (indices 0 and 1), the matching InitTb routine fills them, and the three
		' name fields of element 0 are blanked.
		gintClass = 0
		pC1416FLG = 0
		ReDim Class_Renamed(1)
		InitTbClass(Class_Renamed)
		Class_Renamed(0).strName = ""
		Class_Renamed(0).strName1 = ""
		Class_Renamed(0).strName2 = ""

		gintLesson = 0
		pL1416FLG = 0
		ReDim Lesson(1)
		InitTbLesson(Lesson)
		Lesson(0).strName = ""
		Lesson(0).strName1 = ""
		Lesson(0).strName2 = ""

		gintRoom = 0
		pR1416FLG = 0
		ReDim Room(1)
		' Room is filled with InitTbClass, the same routine used for Class_Renamed.
		InitTbClass(Room)
		Room(0).strName = ""
		Room(0).strName1 = ""
		Room(0).strName2 = ""

		' The intLEN of element 0 depends on a flag: 20 when gSPFlg2 is positive, otherwise 1.
		' Teachers below follow the same pattern with gSPFlg, using 10 or 1.
		If gSPFlg2 > 0 Then
			Room(0).intLEN = 20
		Else
			Room(0).intLEN = 1 '教室  クラスコマ NEW !
		End If

		gintTeach = 0
		pT1416FLG = 0
		ReDim Teach(1)
		InitTbTeach(Teach)
		Teach(0).strName = ""
		Teach(0).strName1 = ""
		Teach(0).strName2 = ""


		If gSPFlg > 0 Then
			Teach(0).intLEN = 10
		Else
			Teach(0).intLEN = 1 '講師クラスコマ NEW !
		End If

		' Sessions and Sentaku are reset like the entity tables, but their counters are
		' LastSessionIndex and ChoiceCount, and they have no 1416 flag.
		LastSessionIndex = 0

		ReDim Sessions(1)
		InitTbJYUGYO(Sessions)

		Sessions(0).strName = ""
		Sessions(0).strName1 = ""
		Sessions(0).strName2 = ""


		ChoiceCount = 0
		ReDim Sentaku(1)
		InitTbGOUDO(Sentaku)

		Sentaku(0).strName = ""
		Sentaku(0).strName1 = ""
		Sentaku(0).strName2 = ""

		ReDim NOKORI(1)


		' All four arrays end with two elements, and the loop below runs Initialize on each of
		' them.
		ReDim InClass2020(1) '2020/05/22
		ReDim InRoom2020(1) '2020/05/22
		ReDim InLesson2020(1) '2020/05/22
		ReDim InTeach2020(1) '2020/05/22

		ReDim InClass2020(1) '2020/05/22
		ReDim InRoom2020(1) '2020/05/22
		ReDim InLesson2020(1) '2020/05/22
		ReDim InTeach2020(1) '2020/05/22
		Dim i As Integer

		For i = 0 To 1
			InClass2020(i).Initialize()
			InRoom2020(i).Initialize()
			InLesson2020(i).Initialize()
			InTeach2020(i).Initialize()

			InClass2020(i).Initialize()
			InRoom2020(i).Initialize()
			InLesson2020(i).Initialize()
			InTeach2020(i).Initialize()


		Next i

		' The Itte arrays start with 11 elements (indices 0–10), and each element is initialized
		' in the loop below. The MAX values set later are separate numbers and do not size these
		' arrays here.
		ReDim ItteK(10)
		ReDim ItteO(10)

		ReDim ItteC(10)
		ReDim ItteC1(10)
		ReDim ItteC1(10)

		ReDim ItteR(10)
		ReDim ItteR1(10)
		ReDim ItteR1(10)

		ReDim ItteL(10)
		ReDim ItteL1(10)
		ReDim ItteL1(10)

		ReDim ItteT(10)
		ReDim ItteT1(10)
		ReDim ItteT1(10)

		ReDim ItteJ(10)
		ReDim ItteS(10)

		For i = 0 To 10
			ItteK(i).Initialize()
			ItteO(i).Initialize()
			ItteC(i).Initialize()
			ItteC1(i).Initialize()
			ItteR(i).Initialize()
			ItteR1(i).Initialize()
			ItteL(i).Initialize()
			ItteL1(i).Initialize()
			ItteT(i).Initialize()
			ItteT1(i).Initialize()
			ItteT1(i).Initialize()
			ItteJ(i).Initialize()
			ItteS(i).Initialize()
		Next i


		' ItteJ is then reallocated to 51 elements and initialized again, so it ends larger than
		' the other Itte arrays.
		ReDim ItteJ(50)

		For i = 0 To 50
			ItteJ(i).Initialize()
		Next i


		' TenatblV gets three elements (indices 0–2), with no per-element initialization here.
		ReDim TenatblV(2)


		ItteKMAX = 50 'LINE ZEN NEW  '2017/04/11
		ItteOMAX = 50 'LINE ZEN NEW  '2017/04/11

		ItteCMAX = 400 'CLASS     'LINE ZEN NEW  '2017/04/11
		ItteRMAX = 400 'ROOM      'LINE ZEN NEW  '2017/04/11
		ItteLMAX = 400 'LESSON    'LINE ZEN NEW  '2017/04/11
		ItteTMAX = 600 'TEACHER   'LINE ZEN NEW  '2017/04/11
		ItteSMAX = 500 'SENTAKU   'LINE ZEN NEW  '2017/04/11
		ItteJMAX = 2500 'JYUGYO   'LINE ZEN NEW  '2017/04/11

		' Indices 0 and 26 both hold a full-width Z. A number n from 1 to 26 therefore maps to the
		' nth letter, and 0 maps to the last letter.
		gstrNumABC(0) = "Ｚ"
		gstrNumABC(1) = "Ａ"
		gstrNumABC(2) = "Ｂ"
		gstrNumABC(3) = "Ｃ"
		gstrNumABC(4) = "Ｄ"
		gstrNumABC(5) = "Ｅ"
		gstrNumABC(6) = "Ｆ"
		gstrNumABC(7) = "Ｇ"
		gstrNumABC(8) = "Ｈ"
		gstrNumABC(9) = "Ｉ"
		gstrNumABC(10) = "Ｊ"
		gstrNumABC(11) = "Ｋ"
		gstrNumABC(12) = "Ｌ"
		gstrNumABC(13) = "Ｍ"
		gstrNumABC(14) = "Ｎ"
		gstrNumABC(15) = "Ｏ"
		gstrNumABC(16) = "Ｐ"
		gstrNumABC(17) = "Ｑ"
		gstrNumABC(18) = "Ｒ"
		gstrNumABC(19) = "Ｓ"
		gstrNumABC(20) = "Ｔ"
		gstrNumABC(21) = "Ｕ"
		gstrNumABC(22) = "Ｖ"
		gstrNumABC(23) = "Ｗ"
		gstrNumABC(24) = "Ｘ"
		gstrNumABC(25) = "Ｙ"
		gstrNumABC(26) = "Ｚ"

		gflgDO = 0 ' 2001/11/16
		gintCHUDAN = 0

		gintUpdateFlg = 0 '2003/06/11

		TenaFLG = 1 '2004/12/28  変更可能と仮定

		' Each view layout value defaults to 0 when no registry entry exists.
		ViewXpC = GetSetting("jalroMexT", "SIZE", "ViewXpC", 0) 'LEFT
		ViewXFC = GetSetting("jalroMexT", "SIZE", "ViewXFC", 0) 'Right

		ViewXpC2 = GetSetting("jalroMexT", "SIZE", "ViewXpC2", 0)
		ViewXFC2 = GetSetting("jalroMexT", "SIZE", "ViewXFC2", 0)

		ViewXpR = GetSetting("jalroMexT", "SIZE", "ViewXpR", 0) 'LEFT
		ViewXFR = GetSetting("jalroMexT", "SIZE", "ViewXFR", 0) 'Right

		ViewXpL = GetSetting("jalroMexT", "SIZE", "ViewXpL", 0) 'LEFT
		ViewXFL = GetSetting("jalroMexT", "SIZE", "ViewXFL", 0) 'Right

		ViewXpT = GetSetting("jalroMexT", "SIZE", "ViewXpT", 0) 'LEFT
		ViewXFT = GetSetting("jalroMexT", "SIZE", "ViewXFT", 0) 'Right

		ViewXpT2 = GetSetting("jalroMexT", "SIZE", "ViewXpT2", 0)
		ViewXFT2 = GetSetting("jalroMexT", "SIZE", "ViewXFT2", 0)

		' ViewXFT3 falls back to ViewXFT, which is read just above, so this read must stay after
		' it. If the result is still 0, ViewXFT is used and written back, so later starts find a
		' stored value.
		ViewXFT3 = GetSetting("jalroMexT", "SIZE", "ViewXFT3", ViewXFT)

		ViewXpL2 = GetSetting("jalroMexT", "SIZE", "ViewXpL2", 0)
		ViewYpL2 = GetSetting("jalroMexT", "SIZE", "ViewYpL2", 0)

		ViewXFL2 = GetSetting("jalroMexT", "SIZE", "ViewXFL2", 0)
		ViewYFL2 = GetSetting("jalroMexT", "SIZE", "ViewYFL2", 0)

		ViewXpR2 = GetSetting("jalroMexT", "SIZE", "ViewXpR2", 0)
		ViewYpR2 = GetSetting("jalroMexT", "SIZE", "ViewYpR2", 0)

		ViewXFR2 = GetSetting("jalroMexT", "SIZE", "ViewXFR2", 0)
		ViewYFR2 = GetSetting("jalroMexT", "SIZE", "ViewYFR2", 0)


		If ViewXFT3 = 0 Then
			ViewXFT3 = ViewXFT
			SaveSetting("jalroMexT", "SIZE", "ViewXFT3", ViewXFT)
		End If

		ViewXpTK = GetSetting("jalroMexT", "SIZE", "ViewXpTK", 0) 'LEFT
		ViewXFTK = GetSetting("jalroMexT", "SIZE", "ViewXFTK", 0) 'Right

		' These two reads use the fields' current values as defaults, so when no entry exists the
		' values held before this call are kept.
		ViewXpTV = GetSetting("jalroMexT", "SIZE", "ViewXpTV3", ViewXpTV) 'LEFT
		ViewXFTV = GetSetting("jalroMexT", "SIZE", "ViewXFTV3", ViewXFTV) 'Right
		' ViewXpT3V defaults to 200 per day; with gintDay = 5 the default is 1000. A stored or
		' computed 0 is replaced by that product and saved under the ViewXpTV key.
		ViewXpT3V = GetSetting("jalroMexT", "SIZE", "ViewXpTV", gintDay * 200) 'LEFT

		If ViewXpTV = 0 Then
			ViewXpTV = ViewXpTV
			SaveSetting("jalroMexT", "SIZE", "ViewXpTV3", ViewXpTV)
		End If
		If ViewXFTV = 0 Then
			ViewXFTV = ViewXFTV
			SaveSetting("jalroMexT", "SIZE", "ViewXFTV3", ViewXFTV)
		End If
		If ViewXpT3V = 0 Then
			ViewXpT3V = gintDay * 200
			SaveSetting("jalroMexT", "SIZE", "ViewXpTV", gintDay * 200) 'LEFT
		End If
		ViewXFT3V = GetSetting("jalroMexT", "SIZE", "ViewXFTV", 0) 'Right

		ViewXpV = GetSetting("jalroMexT", "SIZE", "ViewXpV", 0) 'LEFT
		ViewXFV = GetSetting("jalroMexT", "SIZE", "ViewXFV", 0) 'Right

		ViewXpVT = GetSetting("jalroMexT", "SIZE", "ViewXpVT", 0) 'LEFT
		ViewXFVT = GetSetting("jalroMexT", "SIZE", "ViewXFVT", 0) 'Right

		ViewXpS = GetSetting("jalroMexT", "SIZE", "ViewXpS", 0) 'LEFT
		ViewXFS = GetSetting("jalroMexT", "SIZE", "ViewXFS", 0) 'Right

		ViewYpC = GetSetting("jalroMexT", "SIZE", "ViewYpC", 0) 'LEFT
		ViewYFC = GetSetting("jalroMexT", "SIZE", "ViewYFC", 0) 'Right

		ViewYpC2 = GetSetting("jalroMexT", "SIZE", "ViewYpC2", 0) 'LEFT
		ViewYFC2 = GetSetting("jalroMexT", "SIZE", "ViewYFC2", 0) 'Right

		ViewYpR = GetSetting("jalroMexT", "SIZE", "ViewYpR", 0) 'LEFT
		ViewYFR = GetSetting("jalroMexT", "SIZE", "ViewYFR", 0) 'Right

		ViewYpL = GetSetting("jalroMexT", "SIZE", "ViewYpL", 0) 'LEFT
		ViewYFL = GetSetting("jalroMexT", "SIZE", "ViewYFL", 0) 'Right

		ViewYpT = GetSetting("jalroMexT", "SIZE", "ViewYpT", 0) 'LEFT
		ViewYFT = GetSetting("jalroMexT", "SIZE", "ViewYFT", 0) 'Right

		ViewYpT2 = GetSetting("jalroMexT", "SIZE", "ViewYpT2", 0)
		ViewYFT2 = GetSetting("jalroMexT", "SIZE", "ViewYFT2", 0)

		' Like ViewXFT3, the T3 values fall back to the T values read just above. Each one is
		' saved when it comes out 0.
		ViewYpT3 = GetSetting("jalroMexT", "SIZE", "ViewYpT3", ViewYpT)
		ViewYFT3 = GetSetting("jalroMexT", "SIZE", "ViewYFT3", ViewYFT)

		If ViewYpT3 = 0 Then
			ViewYpT3 = ViewYpT
			SaveSetting("jalroMexT", "SIZE", "ViewYpT3", ViewYpT)
		End If
		If ViewYFT3 = 0 Then
			ViewYFT3 = ViewYFT
			SaveSetting("jalroMexT", "SIZE", "ViewYFT3", ViewYFT)
		End If

		ViewYpTK = GetSetting("jalroMexT", "SIZE", "ViewYpTK", 0) 'LEFT
		ViewYFTK = GetSetting("jalroMexT", "SIZE", "ViewYFTK", 0) 'Right


		ViewYpTV = GetSetting("jalroMexT", "SIZE", "ViewYpTV", 0) 'LEFT
		ViewYFTV = GetSetting("jalroMexT", "SIZE", "ViewYFTV", 0) 'Right

		' The T3V values fall back to the TV values read just above, and each is saved back when
		' it comes out 0.
		ViewYpT3V = GetSetting("jalroMexT", "SIZE", "ViewYpT3V", ViewYpTV)
		ViewYFT3V = GetSetting("jalroMexT", "SIZE", "ViewYFT3V", ViewYFTV)

		If ViewYpT3V = 0 Then
			ViewYpT3V = ViewYpTV
			SaveSetting("jalroMexT", "SIZE", "ViewYpT3V", ViewYpTV)
		End If

		If ViewYFT3V = 0 Then
			ViewYFT3V = ViewYFTV
			SaveSetting("jalroMexT", "SIZE", "ViewYFT3V", ViewYFTV)
		End If

		ViewYpV = GetSetting("jalroMexT", "SIZE", "ViewYpV", 0) 'LEFT
		ViewYFV = GetSetting("jalroMexT", "SIZE", "ViewYFV", 0) 'Right

		ViewYpVT = GetSetting("jalroMexT", "SIZE", "ViewYpVT", 0) 'LEFT
		ViewYFVT = GetSetting("jalroMexT", "SIZE", "ViewYFVT", 0) 'Right

		ViewYpS = GetSetting("jalroMexT", "SIZE", "ViewYpS", 0) 'LEFT
		ViewYFS = GetSetting("jalroMexT", "SIZE", "ViewYFS", 0) 'Right


		' When nothing is stored, the picture size defaults to 3980 by 2720 and the font value
		' defaults to 6.
		ViewSXPic = GetSetting("jalroMexT", "SIZE", "ViewSXPic", 3980)
		ViewSYPic = GetSetting("jalroMexT", "SIZE", "ViewSYPic", 2720)

		ViewNFont = GetSetting("jalroMexT", "SIZE", "ViewNFont", 6)
		SViewFLG = GetSetting("jalroMexT", "OPTION", "SVIEWFLG", 0)


		' Both font ratios default to 10.
		gintFontRatio = GetSetting("jalroMexT", "SIZE", "FontRatio", 10)
		gintFontRatiov2 = GetSetting("jalroMexT", "SIZE", "FontRatiov2", 10)

		' The MojFLG flags always start at 0, unlike the RyakFLG flags below, which are restored
		' from the registry.
		MojFLGC = 0
		MojFLGR = 0
		MojFLGL = 0
		MojFLGT = 0


		RyakFLGC = GetSetting("jalroMexT", "SIZE", "RyakFLGC", 0)
		RyakFLGR = GetSetting("jalroMexT", "SIZE", "RyakFLGR", 0)
		RyakFLGL = GetSetting("jalroMexT", "SIZE", "RyakFLGL", 0)
		RyakFLGT = GetSetting("jalroMexT", "SIZE", "RyakFLGT", 0)


		'	checkC	checkT	checkL	checkR	kindOfDH
		F_CRLT_LimitDHCRLT.intC = GetSetting("jalroMexT", "RemoveFromDH", "checkC", "1")
		' Each of these flags, like intC on the line above, is read with a default of "1", so a
		' missing entry turns it on.
		F_CRLT_LimitDHCRLT.intR = GetSetting("jalroMexT", "RemoveFromDH", "checkR", "1")
		F_CRLT_LimitDHCRLT.intL = GetSetting("jalroMexT", "RemoveFromDH", "checkL", "1")
		F_CRLT_LimitDHCRLT.intT = GetSetting("jalroMexT", "RemoveFromDH", "checkT", "1")

		' Only a stored "0" or a missing entry gives False. Any other stored string gives True.
		If GetSetting("jalroMexT", "RemoveFromDH", "checkRemAll", "0") = "0" Then
			F_Bol_LimitAll = False
		Else
			F_Bol_LimitAll = True
		End If

		' Only the exact string "2" selects type 2. Every other value, including a missing entry,
		' gives 1.
		If GetSetting("jalroMexT", "RemoveFromDH", "kindofDH", "1") = "2" Then
			F_Int_LimitDHType = 2
		Else
			F_Int_LimitDHType = 1
		End If

		F_Int_LimitAlwaysViewUI = GetSetting("jalroMexT", "RemoveFromDH", "AlwaysViewUI", 1)

		GstrNameOfHelpP = GetSetting("jalroMexT", "USER", "NameOfHelp", "")


		' The popup indices and cut flags all start at 0, while gintNOKORISJ starts at -1 instead.
		popCINDEX = 0 '2005/07/04
		popRINDEX = 0 '2005/07/04
		popLINDEX = 0 '2005/07/04
		popTINDEX = 0 '2005/07/04
		popJINDEX = 0 '2005/07/04
		popSINDEX = 0 '2005/07/04
		popSAINDEX = 0 '2005/07/04
		popSENNO = 0 '2005/07/04

		cutCFLG = 0 '2006/10/20
		cutRFLG = 0 '2006/10/20
		cutLFLG = 0 '2006/10/20
		cutTFLG = 0 '2006/10/20
		cutJFLG = 0 '2006/10/20
		cutSFLG = 0 '2006/10/20
		cutSAFLG = 0 '2006/10/20
		gintNOKORISJ = -1 '2009/01/09


		printErr = "印刷の際にプリンタでエラーが発生しました。エラーを解除してから再試行してください"
		printEnd = "ファイルへの出力が終了しました"
		printErr2 = "ファイルの処理でエラーが発生しました。出力を中止します"

		' iNum in element 0 counts the enabled options. Elements 1–18 each get their order (iJUN)
		' from a registry section whose name ends in gstrCSVReg, keyed by the index as text.
		gintGakujiOpt(0).iNum = 0

		For i = 1 To 18

			gintGakujiOpt(i).iJUN = GetSetting("jalroMexT", "GAKUJI" + gstrCSVReg, Trim(i), "0")


			' A positive order turns the option on. A zero or negative stored value is normalised
			' to order 0 with FLG 0.
			If gintGakujiOpt(i).iJUN > 0 Then
				gintGakujiOpt(i).FLG = 1
				gintGakujiOpt(0).iNum = gintGakujiOpt(0).iNum + 1
			Else
				gintGakujiOpt(i).FLG = 0
				gintGakujiOpt(i).iJUN = 0
			End If
		Next

		' When no option is enabled, a default set applies. Indices 1 and 3–8 get orders 1 to 7 in
		' that sequence and iNum becomes 7, while index 2 and indices 9–18 stay off.
		If gintGakujiOpt(0).iNum = 0 Then

			gintGakujiOpt(0).iNum = 7

			gintGakujiOpt(1).iJUN = 1
			gintGakujiOpt(1).FLG = 1

			gintGakujiOpt(3).iJUN = 2
			gintGakujiOpt(3).FLG = 1

			gintGakujiOpt(4).iJUN = 3
			gintGakujiOpt(4).FLG = 1

			gintGakujiOpt(5).iJUN = 4
			gintGakujiOpt(5).FLG = 1

			gintGakujiOpt(6).iJUN = 5
			gintGakujiOpt(6).FLG = 1

			gintGakujiOpt(7).iJUN = 6
			gintGakujiOpt(7).FLG = 1

			gintGakujiOpt(8).iJUN = 7
			gintGakujiOpt(8).FLG = 1

		End If

		' The FLG of element 0 holds the RENZOKU setting, separate from the per-option flags.
		gintGakujiOpt(0).FLG = GetSetting("jalroMexT", "GAKUJI" + gstrCSVReg, "RENZOKU", "0")

		gintFRAME = GetSetting("jalroMexT", "Print" + gstrPrtReg, "FRAME", 0)

		gintSenflg = GetSetting("jalroMexT", "Print" + gstrPrtReg, "Senflg", 0)
		gintSenClsflg = GetSetting("jalroMexT", "Print" + gstrPrtReg, "SenClsflg", 0)
		gintObiStart = GetSetting("jalroMexT", "OBI", "Start", 1)
		gintObiDay = GetSetting("jalroMexT", "OBI", "Day", 5)
		gintObiHour = GetSetting("jalroMexT", "OBI", "Hour", 6)

		' Obi slots are numbered day by day, then hour by hour, counting only slots with a
		' positive NumberMatrix entry. For example, with 2 days and 3 hours, where day 1 has slots
		' 1 and 3 and day 2 has slots 1 and 2, the numbers are (1,1)=1, (1,3)=2, (2,1)=3 and
		' (2,2)=4, and gintObiMax ends at 4. Slots without an entry keep whatever gintobiNum held
		' before.
		gintObiMax = 0

		Dim cursorImage As Bitmap

		For i = 1 To gintDay
			Dim j As Integer

			For j = 1 To gintHour
				If gintKihon.NumberMatrix(i, j) > 0 Then
					gintObiMax = gintObiMax + 1
					gintobiNum(i, j) = gintObiMax

				End If
			Next
		Next

		' Six F entries (day, hour and text) and six G entries (day and text) are read, with
		' defaults of 0 and an empty string. Index 0 of these arrays is not set here.
		gintObiFD(1) = GetSetting("jalroMexT", "OBI", "FD1", 0)
		gintObiFH(1) = GetSetting("jalroMexT", "OBI", "FH1", 0)
		gstrObiFL(1) = GetSetting("jalroMexT", "OBI", "FJ1", "")

		gintObiFD(2) = GetSetting("jalroMexT", "OBI", "FD2", 0)
		gintObiFH(2) = GetSetting("jalroMexT", "OBI", "FH2", 0)
		gstrObiFL(2) = GetSetting("jalroMexT", "OBI", "FJ2", "")

		gintObiFD(3) = GetSetting("jalroMexT", "OBI", "FD3", 0)
		gintObiFH(3) = GetSetting("jalroMexT", "OBI", "FH3", 0)
		gstrObiFL(3) = GetSetting("jalroMexT", "OBI", "FJ3", "")

		gintObiFD(4) = GetSetting("jalroMexT", "OBI", "FD4", 0)
		gintObiFH(4) = GetSetting("jalroMexT", "OBI", "FH4", 0)
		gstrObiFL(4) = GetSetting("jalroMexT", "OBI", "FJ4", "")

		gintObiFD(5) = GetSetting("jalroMexT", "OBI", "FD5", 0)
		gintObiFH(5) = GetSetting("jalroMexT", "OBI", "FH5", 0)
		gstrObiFL(5) = GetSetting("jalroMexT", "OBI", "FJ5", "")

		gintObiFD(6) = GetSetting("jalroMexT", "OBI", "FD6", 0)
		gintObiFH(6) = GetSetting("jalroMexT", "OBI", "FH6", 0)
		gstrObiFL(6) = GetSetting("jalroMexT", "OBI", "FJ6", "")

		gintObiGD(1) = GetSetting("jalroMexT", "OBI", "GD1", 0)
		gstrObiGL(1) = GetSetting("jalroMexT", "OBI", "GJ1", "")

		gintObiGD(2) = GetSetting("jalroMexT", "OBI", "GD2", 0)
		gstrObiGL(2) = GetSetting("jalroMexT", "OBI", "GJ2", "")

		gintObiGD(3) = GetSetting("jalroMexT", "OBI", "GD3", 0)
		gstrObiGL(3) = GetSetting("jalroMexT", "OBI", "GJ3", "")

		gintObiGD(4) = GetSetting("jalroMexT", "OBI", "GD4", 0)
		gstrObiGL(4) = GetSetting("jalroMexT", "OBI", "GJ4", "")

		gintObiGD(5) = GetSetting("jalroMexT", "OBI", "GD5", 0)
		gstrObiGL(5) = GetSetting("jalroMexT", "OBI", "GJ5", "")

		gintObiGD(6) = GetSetting("jalroMexT", "OBI", "GD6", 0)
		gstrObiGL(6) = GetSetting("jalroMexT", "OBI", "GJ6", "")


		' The resource icon is scaled to the default cursor size before it is turned into an icon
		' handle for the new Cursor. The handle is a copy, so the drawing and bitmap are freed.
		CURico = My.Resources._2004point3
		cursorImage = New Bitmap(Cursors.Default.Size.Width, Cursors.Default.Size.Height)
		Using g As Graphics = Graphics.FromImage(cursorImage)
			g.DrawImage(CURico.ToBitmap, 0, 0, Cursors.Default.Size.Width, Cursors.Default.Size.Height)
		End Using
		CurBring = New Cursor(cursorImage.GetHicon)
		cursorImage.Dispose()


	End Sub


End Module
