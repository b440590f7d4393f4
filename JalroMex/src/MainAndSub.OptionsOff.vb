' Resets the scheduling options to off and prepares the day and hour arrays, all through
' module-level globals. subGetOptOFF zeroes most option flags and forces a few to non-positive
' values. Several other options are instead reloaded from saved settings under the "OPTION" &
' gstrOptReg section. InitDayAndHour only ever enlarges arrays.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module MainAndSub

    Public Sub subGetOptOFF()

        ' Passing the current value as the default leaves it unchanged when no saved entry exists.
        gintSIKO = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "SIKO", gintSIKO)

        gintONAJI = 0
        gintONAJIJS = 0

        gintONAJIJSEN = 0

        gintABC = 0

        gintNoTndm = 0

        GintNoOverHiruyasumi = 0


        ' Negating the absolute value keeps the magnitude, so 5 and -5 both become -5.
        gintOPTMAX = -Math.Abs(gintOPTMAX)
        gintOPTREN = -Math.Abs(gintOPTREN)
        gintOPTRENBRK = 0


        gintOPT1JKN = -Math.Abs(gintOPT1JKN)
        gintOPT1JKI = -Math.Abs(gintOPT1JKI)
        gintOPTGOZEN = 0


        gintTCLSRen = 0

        gintOPTYOKO = 0

        gintMASK = fstriNMExpand("0")
        gintTeachMASK = 0
        gintSMASK = 0

        GintAfter_CLAB = 0
        GintAfter_TEAB = 0


        gintOBIFLG = -Math.Abs(gintOBIFLG)
        gintNIDOBI = 0
        gintOSIDASI = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OSIDASI", gintOSIDASI) '自動出力

        gintOSIDASIRoom = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OSIDASIR", 1)        '自動出力時の教室名用

        gintTEIAN = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "TEIAN", gintTEIAN)
        gintOPTCHO = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTCHOU", gintOPTCHO)
        gintTryLIMIT = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTTRYLIMIT", gintTryLIMIT)

        gstrOptionSettei = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "SetteiName", "全解除")


    End Sub

    Public Function InitDayAndHour() As Boolean

        Dim rtn As Boolean

        ' Sized by the larger count, so day 20 and hour 18 give upper bounds 20 and 21.
        If gintDay > 16 Or gintHour > 16 Then
            If gintDay > gintHour Then
                gintobiNum = Nothing

                gintobiNum = New Integer(gintDay, gintDay + 1) {}

            Else

                gintobiNum = Nothing

                gintobiNum = New Integer(gintHour, gintHour + 1) {}

            End If
        End If

        If gintDay > 14 Then

            ' Array.Resize keeps existing entries, so earlier labels survive.
            Array.Resize(gstrDay, gintDay + 1)
            Array.Resize(gstrPrintDATE, gintDay + 1)
            Array.Resize(gstrCSVDATE, gintDay + 1)

        End If
        If gintHour > 16 Then

            Array.Resize(gstrHour, gintHour + 1)

        End If

        TenaARI.Initialize()

        gintMASK.Initialize()

        Return rtn

    End Function

End Module
