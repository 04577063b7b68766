' Holds one member's profile data, where each friend introduction carries its own nested member.
' Two comparers sort members by ID and introductions by Seq.
Imports System.Collections.Generic
Imports zenviTor

Public Class PneMember
    Public MemberId As String = ""
    Public MemberImgName As String = ""
    Public Nickname As String = ""
    Public ProfItems As List(Of NSKeyValue) = New List(Of NSKeyValue)
    Public FriendIntroList As List(Of PneMember.FriendIntro) = New List(Of PneMember.FriendIntro)
    Public MyIntro As String = ""

    Public Function MemberHtmlNameF() As String
        Return "f_m_" + MemberId + ".html"
    End Function

    ''' <summary>
    ''' Contains is called late-bound, so at run time text must be an object that has that method,
    ''' such as a String. The marker searched for comes from PACfg.GetExtensions, which is given a
    ''' key and the profile heading text.
    ''' </summary>
    Public Shared Function IsMemberProfFormat(ByVal text As Object) As Boolean
        Return text.Contains(PACfg.GetExtensions("PneMember.IsMemberProfFormat.1", "<h3>プロフィール</h3>"))
    End Function

    Class MemberComparer
        Implements IComparer(Of PneMember)
        Public Function Compare(ByVal x As PneMember, ByVal y As PneMember) As Integer Implements IComparer(Of PneMember).Compare
            Dim wX As String = x.MemberId
            Dim wY As String = y.MemberId
            ' IDs are compared as text, so "10" sorts before "9".
            Return wX.CompareTo(wY)
        End Function
    End Class

    Class FriendIntro
        Public Seq As Integer
        Public FriendMember As PneMember = New PneMember
        Public Intro As String = ""

        Class FriendIntroComparer
            Implements IComparer(Of PneMember.FriendIntro)
            Public Function Compare(ByVal x As PneMember.FriendIntro, ByVal y As PneMember.FriendIntro) As Integer Implements IComparer(Of PneMember.FriendIntro).Compare
                ' Sorting follows Seq in ascending order.
                Return x.Seq - y.Seq
            End Function
        End Class
    End Class
End Class
