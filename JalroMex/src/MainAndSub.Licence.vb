Option Strict Off
Option Explicit On

Partial Module MainAndSub

    'ライセンスの確認：登録情報を読み、ライセンスサーバーに問い合わせる。0=未登録
    Public Function LicRegCheck() As Integer
        ' Reads the stored user ID, key and user count from the application's saved settings, so
        ' missing entries become empty strings and 0.
        gstrUserID = GetSetting("jalroMexT", "USER", "UserID", "")
        GStrUSERLicence = GetSetting("jalroMexT", "USER", "Licence", "")
        gintUsers = Val(GetSetting("jalroMexT", "USER", "Users", "0"))
        ' Returns 1 only when the server accepts "check" with the ID and key joined by one space;
        ' gintUsers is not sent.
        If LicenceServer.Request("check", gstrUserID & " " & GStrUSERLicence) Then Return 1
        Return 0
    End Function

    'ライセンスマネージャーを開く
    Public Function LaunchActivator(ByVal blnShow As Boolean, ByVal LicDat As String) As Boolean
        LaunchActivator = LicenceServer.Request("activate", LicDat)
        ' The message box appears only when blnShow is True, but the failure result is returned
        ' either way.
        If Not LaunchActivator And blnShow Then MsgBox("ライセンスサーバーに接続できませんでした。", MsgBoxStyle.Critical, "ライセンスマネージャー")
    End Function

    'このパソコンでのライセンスキーの使用を解除する
    Public Function OptOutLicense() As Boolean
        ' Sends the same ID-and-key string that LicRegCheck builds, from the globals it fills.
        OptOutLicense = LicenceServer.Request("release", gstrUserID & " " & GStrUSERLicence)
        If Not OptOutLicense Then MsgBox("ライセンスキーの使用を解除できませんでした。", MsgBoxStyle.Critical, "ライセンスキーの使用解除　失敗")
    End Function

End Module
