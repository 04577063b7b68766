// pne: turns the plain URLs in the texts of rebuilt pages into links, as the SNS showed them.
$(function () {
    $(".body, .text").each(function () {
        $(this).html($(this).html().replace(/(^|[^"'=>])(https?:\/\/[-_.!~*'()a-zA-Z0-9;\/?:@&=+$,%#]+)/g, '$1<a href="$2" target="_blank">$2</a>'));
    });
});
