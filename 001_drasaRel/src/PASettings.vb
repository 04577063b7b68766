''' <summary>
''' Holds one SNS's saved options as public fields, which XmlSerializer reads from and writes to
''' that SNS's settings.xml.
''' </summary>
Public Class PASettings
    Public Username As String
    Public Password As String
    Public MemberId As String

    Public StartYear As String
    Public StartMonth As String
    Public CommuId As Integer
    Public StartTopicId As Integer
    Public TopicIdList As List(Of String)

    Public StartMsgYear As String
    Public StartMsgMonth As String
    Public StartMsgType As String

    Public StartAlbumId As String
    Public AlbumIdList As List(Of String)
    Public AlbumTitleList As New List(Of String)

    Public StartFriendId As String
    Public FriendIdList As List(Of String)
    Public FriendNameList As List(Of String)

    ''' <summary>
    ''' Must equal the name of the folder holding the file; GetSnsIdUrlList skips any folder where
    ''' they differ.
    ''' </summary>
    Public SnsId As String = ""
    Public SnsUrl As String = ""
    Public Licensekey As String = ""
    Public Diaries As New List(Of PneDiary)
    Public DiaryNextDLId As String = ""
    Public SnsType As String

End Class
