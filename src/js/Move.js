// Lets the floating notice box be dragged about the page.
document.addEventListener("mousedown", function (e) {
    var div = document.getElementById("lanvevanMoveDiv");
    if (!div || !div.contains(e.target)) return;
    var dx = e.clientX - div.offsetLeft, dy = e.clientY - div.offsetTop;
    var move = function (m) { div.style.left = (m.clientX - dx) + "px"; div.style.top = (m.clientY - dy) + "px"; div.style.right = "auto"; };
    document.addEventListener("mousemove", move);
    document.addEventListener("mouseup", function () { document.removeEventListener("mousemove", move); }, { once: true });
});
