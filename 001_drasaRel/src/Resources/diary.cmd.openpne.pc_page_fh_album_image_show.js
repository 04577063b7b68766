// Diary cmd: a link to an SNS album photo shows the rebuilt photo (album_img_obj of album.js).
$(function () {
    if (typeof album_img_obj === "undefined") { return; }
    $(".body a[href*='a=page_fh_album_image_show']").each(function () {
        var id = (this.href.match(/target_c_album_image_id=([0-9]+)/) || [])[1];
        $.each(album_img_obj, function (i, p) {
            if (p.album_image === id) {
                $(this).replaceWith('<a href="../album_work/f_album_' + p.album_id + '_image_' + id + '.html"><img src="../album_work/' + p.image_filename + '" width="' + p.image_width180 + '" height="' + p.image_height180 + '" alt="" /></a>');
            }
        }.bind(this));
    });
});
