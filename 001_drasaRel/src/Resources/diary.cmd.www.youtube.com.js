// Diary cmd: a YouTube link in a diary gets its player embedded after it.
$(function () {
    $(".body a[href*='www.youtube.com/watch']").each(function () {
        var id = (this.href.match(/[?&]v=([-_a-zA-Z0-9]+)/) || [])[1];
        if (id) { $(this).after('<br /><iframe width="425" height="350" src="https://www.youtube.com/embed/' + id + '" frameborder="0"></iframe>'); }
    });
});
