Imports zenviTor

''' <summary>
''' Test unit derived from NSTestBase that reports its own name and, in TestAll, runs a message-box
''' smoke check followed by a fixed list of resource-content checks, all in one call with no shared
''' state.
''' </summary>
Public Class PATest
    Inherits NSTestBase
    Public Overrides Function TestUnitName() As String
        ' Kept equal to the class name, so renaming the class needs this string changed by hand.
        Return "PATest"
    End Function

    ''' <summary>
    ''' Opens and disposes a rich message box as a smoke check. Then each assertion expects the
    ''' named embedded resource to be non-empty and not whitespace. A renamed resource file must be
    ''' renamed here too.
    ''' </summary>
    Public Overrides Sub TestAll()
        ' Any exception from construction, Show or Dispose leaves TestAll before the resource
        ' checks run.
        Dim rmb As New NSRichMessageBox
        rmb.Show()
        rmb.Dispose()

        ' Passing False against IsNullOrWhiteSpace makes Nothing, an empty string or whitespace
        ' alone count as failure.
        assert(False, String.IsNullOrWhiteSpace(PAUtils.ReadResource("diary.cmd.openpne.pc_page_fh_album.js")))
        assert(False, String.IsNullOrWhiteSpace(PAUtils.ReadResource("diary.cmd.openpne.pc_page_fh_album_image_show.js")))
        assert(False, String.IsNullOrWhiteSpace(PAUtils.ReadResource("diary.cmd.www.youtube.com.js")))
        ' Dotted prefixes such as js. are part of the name handed to ReadResource.
        assert(False, String.IsNullOrWhiteSpace(PAUtils.ReadResource("js.jQuery.js")))
        assert(False, String.IsNullOrWhiteSpace(PAUtils.ReadResource("js.drasaRel.js")))
        assert(False, String.IsNullOrWhiteSpace(PAUtils.ReadResource("js.pne.js")))
        ' Template names from here on carry no dotted prefix.
        assert(False, String.IsNullOrWhiteSpace(PAUtils.ReadResource("tpl_album.txt")))
        assert(False, String.IsNullOrWhiteSpace(PAUtils.ReadResource("tpl_album_image.txt")))
        assert(False, String.IsNullOrWhiteSpace(PAUtils.ReadResource("tpl_commu.txt")))
        assert(False, String.IsNullOrWhiteSpace(PAUtils.ReadResource("tpl_commu_topic.txt")))
        assert(False, String.IsNullOrWhiteSpace(PAUtils.ReadResource("tpl_commu_topic_comment.txt")))
        assert(False, String.IsNullOrWhiteSpace(PAUtils.ReadResource("tpl_daiary_comment.txt")))
        assert(False, String.IsNullOrWhiteSpace(PAUtils.ReadResource("tpl_diary.txt")))
        assert(False, String.IsNullOrWhiteSpace(PAUtils.ReadResource("tpl_index.txt")))
        assert(False, String.IsNullOrWhiteSpace(PAUtils.ReadResource("tpl_member.txt")))
        assert(False, String.IsNullOrWhiteSpace(PAUtils.ReadResource("tpl_msg.txt")))
        assert(False, String.IsNullOrWhiteSpace(PAUtils.ReadResource("tpl_test.txt")))
    End Sub
End Class
