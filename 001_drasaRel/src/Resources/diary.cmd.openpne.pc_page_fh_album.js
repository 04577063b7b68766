// Diary cmd: a link to an SNS album shows the rebuilt album's cover (album_obj of album.js).
$(function () {
    if (typeof album_obj === "undefined") { return; }
    $(".body a[href*='a=page_fh_album&']").each(function () {
        var id = (this.href.match(/target_c_album_id=([0-9]+)/) || [])[1];
        $.each(album_obj, function (i, a) {
            if (a.album_id === id) {
                $(this).replaceWith('<a href="../album_work/f_album_' + id + '.html"><img src="../album_work/' + a.album_cover_image + '" width="' + a.image_width180 + '" height="' + a.image_height180 + '" alt="" /></a>');
            }
        }.bind(this));
    });
});
