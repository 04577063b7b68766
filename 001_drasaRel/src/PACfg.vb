' Keeps the selected SNS's settings, its cookie container and its extension table in one shared
' instance that is created on first use, and builds every per-SNS file and folder path from those
' settings. ChangeSettings must run first. It loads that SNS's settings.xml, fills in missing
' fields, writes the file back and makes it current. It also drops the previous cookie and
' extension table, and for some hosts writes a new extensions.txt. Until then GetCurrentSettings
' throws, and so do the path, URL and SNS type helpers that call it. GetSnsIdUrlList lists the SNS
' folders on disk with the most recently saved first, and AddSettings and UpdateSettings write
' settings through the same XML serializer that reads them.
Imports System.IO
Imports System.Xml.Serialization
Imports zenviTor

Public Class PACfg
    Private Const FILENAME_SETTINGS = "settings.xml"
    ''' <summary>
    ''' Created on the first GetInstance call and never replaced, so every shared member reads and
    ''' writes state through this one object.
    ''' </summary>
    Private Shared _instance As PACfg = Nothing
    ''' <summary>
    ''' Holds session cookies for the selected SNS only; ChangeSettings sets it back to Nothing so
    ''' cookies do not carry over to another SNS.
    ''' </summary>
    Private _cookie As System.Net.CookieContainer = Nothing
    ''' <summary>
    ''' Nothing until ChangeSettings succeeds; existCurrentSettings tests exactly this field.
    ''' </summary>
    Private _current_settings As PASettings = Nothing
    ''' <summary>
    ''' Key/value table parsed from extensions.txt, loaded lazily by GetExtensions and discarded by
    ''' resetExtensions on every SNS change.
    ''' </summary>
    Private Shared _extensions As Hashtable
#Region "シングルトン"
    Private Sub New()
    End Sub
    Public Shared Function GetInstance() As PACfg
        If _instance Is Nothing Then
            _instance = New PACfg
        End If
        Return _instance
    End Function
#End Region
#Region "プロパティ"
    Public Shared Function existCurrentSettings() As Boolean
        Return Not GetInstance()._current_settings Is Nothing
    End Function
    Public Shared Function GetCurrentSettings() As PASettings
        If Not existCurrentSettings() Then
            Throw New Exception("SNS固有設定情報が未選択")
        End If
        Return GetInstance()._current_settings
    End Function
    Public Shared Function PathSnsRoot() As String
        ' Plain string concatenation: no separator is inserted between PATH_APP_ROOT and the SNS
        ' id, and the result ends with DIR_SEPARATOR.
        Return PAUtils.PATH_APP_ROOT + GetCurrentSettings().SnsId + PAUtils.DIR_SEPARATOR
    End Function
    Public Shared Function PathSnsRootFullName() As String
        Return New DirectoryInfo(PathSnsRoot()).FullName
    End Function
    Public Shared Function PathDiaryWork() As String
        Return WorkPath("diary_work")
    End Function
    Public Shared Function PathCommuWork() As String
        Return WorkPath("commu_work")
    End Function
    Public Shared Function PathMsgWork() As String
        Return WorkPath("msg_work")
    End Function
    Public Shared Function PathAlbumWork() As String
        Return WorkPath("album_work")
    End Function
    Public Shared Function PathMemberWork() As String
        Return WorkPath("member_work")
    End Function
    ''' <summary>
    ''' Example: with SnsId "abc", WorkPath("diary_work") gives PATH_APP_ROOT + "abc" +
    ''' DIR_SEPARATOR + "diary_work" + DIR_SEPARATOR; the folder itself is not created here.
    ''' </summary>
    Private Shared Function WorkPath(ByVal dir_name As String) As String
        Return PAUtils.PATH_APP_ROOT + GetCurrentSettings().SnsId + PAUtils.DIR_SEPARATOR + dir_name + PAUtils.DIR_SEPARATOR
    End Function
    Public Shared Function UrlBase() As String
        Return GetCurrentSettings().SnsUrl
    End Function


    Public Shared Function SnsName() As String
        Return GetCurrentSettings().SnsId
    End Function
    Public Shared Function CssName() As String
        Return "sns.css"
    End Function
    Public Shared Function PathIndexHtml()
        Return Path.Combine(PACfg.PathSnsRoot, "index.html")
    End Function

    Public Shared Function PathCss() As String
        Return Path.Combine(PACfg.PathSnsRoot, CssName)
    End Function
    Public Shared Function PathJsDir() As String
        Return Path.Combine(PACfg.PathSnsRoot, "js")
    End Function
    Public Shared Function PathProfItems() As String
        Return Path.Combine(PACfg.PathSnsRoot, "prof_items.txt")
    End Function
    Public Shared Function PathExtensionDir() As String
        Return Path.Combine(PACfg.PathSnsRoot, "extension")
    End Function
    Public Shared Function PathExtensionsText() As String
        Return Path.Combine(PACfg.PathSnsRoot, Path.Combine("extension", "extensions.txt"))
    End Function

    Public Shared Function IsPNE2() As Boolean
        ' Exact, case-sensitive comparison; ChangeSettings gives a missing SnsType the value
        ' "PNE2", so older settings files count as PNE2.
        Return "PNE2".Equals(GetCurrentSettings.SnsType)
    End Function
    Public Shared Function IsFC2() As Boolean
        Return "FC2".Equals(GetCurrentSettings.SnsType)
    End Function

#End Region
#Region "設定・ファイルの読み書き"
    Public Shared Sub ChangeSettings(SnsId As String)
        Dim s_path As String = Path.Combine(PAUtils.PATH_APP_ROOT, SnsId)
        s_path = Path.Combine(s_path, FILENAME_SETTINGS)
        ' A missing file throws before any state changes, so the previously selected SNS stays
        ' current along with its cookie and extension table.
        If Not File.Exists(s_path) Then
            Throw New Exception("設定ファイルが見つかりません。")
        End If
        ' A deserialization failure propagates the same way and also leaves the prior selection
        ' intact.
        Dim settings As PASettings = ReadSettings(s_path)

        '旧バージョン対策（設定ファイルにプロパティが存在しない場合）=====
        settings.MemberId = NSUtils.DefaultValue(settings.MemberId, "0")
        settings.Password = NSUtils.DefaultValue(settings.Password, "")
        settings.Username = NSUtils.DefaultValue(settings.Username, "")

        settings.StartYear = NSUtils.DefaultValue(settings.StartYear, 2012)
        settings.StartMonth = NSUtils.DefaultValue(settings.StartMonth, 3)
        settings.CommuId = NSUtils.DefaultValue(settings.CommuId, 0)
        settings.StartTopicId = NSUtils.DefaultValue(settings.StartTopicId, 0)
        settings.TopicIdList = NSUtils.DefaultList(settings.TopicIdList, New List(Of String))

        settings.StartMsgYear = NSUtils.DefaultValue(settings.StartMsgYear, 2012)
        settings.StartMsgMonth = NSUtils.DefaultValue(settings.StartMsgMonth, 3)
        settings.StartMsgType = NSUtils.DefaultValue(settings.StartMsgType, 1)

        settings.StartAlbumId = NSUtils.DefaultValue(settings.StartAlbumId, 0)
        settings.AlbumIdList = NSUtils.DefaultList(settings.AlbumIdList, New List(Of String))

        settings.StartFriendId = NSUtils.DefaultValue(settings.StartFriendId, 0)
        settings.FriendIdList = NSUtils.DefaultList(settings.FriendIdList, New List(Of String))
        settings.FriendNameList = NSUtils.DefaultList(settings.FriendNameList, New List(Of String))

        settings.Licensekey = NSUtils.DefaultValue(settings.Licensekey, "testing")
        settings.SnsType = NSUtils.DefaultValue(settings.SnsType, "PNE2")
        '================================================================================

        SaveSettings(settings)
        ' The SaveSettings call just above rewrites the file with the filled-in fields, which also
        ' refreshes its write time so this SNS sorts first in GetSnsIdUrlList. The current
        ' settings must be assigned before PathExtensionsText is used below, because that path is
        ' built from them.
        GetInstance()._current_settings = settings

        GetInstance()._cookie = Nothing '前のSNSのCookieクリア

        ' Clearing the table makes the next GetExtensions call read the extensions.txt of the
        ' newly selected SNS, including a file written just below.
        PACfg.resetExtensions() '前のSNSの拡張情報破棄

        ' Case-insensitive substring test on the URL; for other hosts any existing extensions.txt
        ' is left untouched.
        If settings.SnsUrl.ToLower.Contains("mysns.tv") Then
            'MYSNS.TVの場合の拡張情報初期化
            Dim fi As New DirectoryInfo(PACfg.PathExtensionsText)
            ' fi points at extensions.txt itself, so Parent is the extension folder, which is
            ' created before the resource is written into it.
            fi.Parent.Create()
            PAUtils.WriteResourceToFile(fi.FullName, "extensions_mysns.txt")
        End If
    End Sub

    ''' <summary>
    ''' Orders entries by the write time of each SNS's settings.xml, newest first, by comparing y
    ''' with x; each key must be an SNS folder name.
    ''' </summary>
    Public Class LastWrittenFirstComparer
        Implements IComparer(Of NSKeyValue)
        Public Function Compare(x As NSKeyValue, y As NSKeyValue) As Integer Implements System.Collections.Generic.IComparer(Of NSKeyValue).Compare
            Dim path_x As String = Path.Combine(Path.Combine(PAUtils.PATH_APP_ROOT, x.key), FILENAME_SETTINGS)
            Dim fi_x As New FileInfo(path_x)
            Dim path_y As String = Path.Combine(Path.Combine(PAUtils.PATH_APP_ROOT, y.key), FILENAME_SETTINGS)
            Dim fi_y As New FileInfo(path_y)
            Return fi_y.LastWriteTime.CompareTo(fi_x.LastWriteTime)
        End Function
    End Class
    Public Function GetSnsIdUrlList() As List(Of NSKeyValue)
        Dim ret As New List(Of NSKeyValue)
        ' Only direct subfolders of PATH_APP_ROOT that contain settings.xml are listed; a file
        ' that fails to deserialize throws out of the whole scan.
        For Each di In New DirectoryInfo(PAUtils.PATH_APP_ROOT).GetDirectories()
            Dim s_path As String = Path.Combine(di.FullName, FILENAME_SETTINGS)
            If File.Exists(s_path) Then
                Dim settings = ReadSettings(s_path)
                If settings.SnsId <> di.Name Then
                    ' Static keeps the flag across calls on this instance, so only the first
                    ' id/folder mismatch is reported, while every mismatched folder is still
                    ' skipped.
                    Static Once As Boolean = False
                    If Not Once Then
                        NSUtils.MsgInfo("フォルダ名不正：SNS ID=" + settings.SnsId + " フォルダ名=" + di.Name)
                        Once = True
                    End If
                    Continue For
                End If
                Dim skv As New NSKeyValue
                skv.key = settings.SnsId
                skv.value = settings.SnsUrl
                ret.Add(skv)
            End If
        Next
        ret.Sort(New LastWrittenFirstComparer())
        Return ret
    End Function
    ''' <summary>
    ''' Writes a minimal file with only the id, URL and type. The folder PATH_APP_ROOT/sns_id must
    ''' already exist, because SaveSettings does not create it. ChangeSettings fills in the other
    ''' fields later.
    ''' </summary>
    Public Sub AddSettings(sns_id As String, sns_url As String, sns_type As String)
        Dim new_settings As New PASettings
        new_settings.SnsId = sns_id
        new_settings.SnsUrl = sns_url
        new_settings.SnsType = sns_type
        SaveSettings(new_settings)
    End Sub
    ''' <summary>
    ''' Only writes the file; the settings held as current by ChangeSettings are not replaced.
    ''' </summary>
    Public Sub UpdateSettings(ByRef settings As PASettings)
        SaveSettings(settings)
    End Sub

    Private Shared Function ReadSettings(ByVal s_path As String) As PASettings
        Dim st = New FileStream(s_path, FileMode.Open)
        ' The stream is closed in Finally whether or not deserialization succeeds; the Catch only
        ' rethrows.
        Try
            Dim xmlSerial = New XmlSerializer(GetType(PASettings))
            Return DirectCast(xmlSerial.Deserialize(st), PASettings)
        Catch ex As Exception
            Throw ex
        Finally
            st.Close()
        End Try
    End Function
    Private Shared Sub SaveSettings(ByVal settings As PASettings)
        ' The target folder comes from settings.SnsId, so that value decides which SNS's file is
        ' overwritten; FileMode.Create truncates any existing file.
        Dim s_path As String = Path.Combine(PAUtils.PATH_APP_ROOT, settings.SnsId)
        s_path = Path.Combine(s_path, FILENAME_SETTINGS)
        Dim xmlSerial As New XmlSerializer(GetType(PASettings))
        Dim stWriter As New FileStream(s_path, FileMode.Create)
        xmlSerial.Serialize(stWriter, settings)
        stWriter.Close()
    End Sub
#End Region 'ファイルの読み書き
#Region "extensions.txtアクセス"
    Private Shared Sub resetExtensions()
        _extensions = Nothing
    End Sub
    Public Shared Function GetExtensions(key As String, defaultValue As String) As String
        ' Once the file has loaded, it is not read again until the next SNS change. While the file
        ' is absent the table stays Nothing, so each call checks the disk again and returns the
        ' default.
        If _extensions Is Nothing Then
            If File.Exists(PACfg.PathExtensionsText) Then
                '初回読み込み(拡張通知テキスト行数は最初から内部で定義されたものだけなので常に一定。)
                _extensions = NSUtils.ReadProperties(PACfg.PathExtensionsText)
                ' Shows the META.name and META.desc entries once, when the file is first loaded.
                Dim msg As String = CStr(_extensions.Item("META.name")) + vbNewLine & _extensions.Item("META.desc")
                NSUtils.MsgInfoTop(msg)
            End If
        End If
        Dim ret As String = Nothing
        If Not _extensions Is Nothing Then
            ret = _extensions.Item(key)
        End If
        ' A key missing from the table, or no file at all, yields defaultValue, so callers'
        ' built-in values apply unless extensions.txt overrides them.
        If ret Is Nothing Then
            Return defaultValue
        End If
        Return ret
    End Function
#End Region 'extensions.txtアクセス
#Region "Cookie"
    Public Shared Function GetCookie() As System.Net.CookieContainer
        ' With no SNS selected the cookie is reported as Nothing, and SetCookie likewise ignores
        ' its argument.
        If existCurrentSettings() Then
            Return GetInstance()._cookie
        End If
        Return Nothing
    End Function
    Public Shared Sub SetCookie(ByRef c As System.Net.CookieContainer)
        If existCurrentSettings() Then
            GetInstance()._cookie = c
        End If
    End Sub

#End Region
End Class
