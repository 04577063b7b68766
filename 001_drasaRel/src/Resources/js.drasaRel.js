// drasaRel: marks the link of the page being shown in the lists of a rebuilt page.
$(function () {
    var here = location.pathname.split("/").pop();
    $(".list a").each(function () {
        if ($(this).attr("href") === here) { $(this).addClass("current"); }
    });
});
