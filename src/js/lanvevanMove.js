// Shows a notice (HTML) in a floating box at the top of the page.
function setTexttoDiv(text) {
    var show = function () {
        var div = document.createElement("div");
        div.id = "lanvevanMoveDiv";
        div.style.cssText = "position:absolute;top:4px;right:4px;width:320px;padding:6px;border:1px solid #999;background:#FFFFE0;font-size:12px;z-index:99";
        div.innerHTML = text;
        document.body.appendChild(div);
    };
    if (document.body) show(); else window.addEventListener("load", show);
}
