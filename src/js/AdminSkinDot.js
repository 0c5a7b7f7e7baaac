// The client functions that the pages put into their buttons' and rows' attributes.
var currentcolor = "";

function SkyConfirm(text) { return window.confirm(text); }
function SkyConfig() { return SkyConfirm("您确定要写入这个注册码吗?"); }
function SkyDBConfig() { return SkyConfirm("初始化将清空教师、学生、课程、成绩等数据,您确定要继续吗?"); }
function Jslanvevan() { return SkyConfirm("您确定要保存这些设置吗?"); }
function SkyCourse() { return SkyConfirm("您确定要保存这门课程吗?"); }
function SkyTeacherreg() { return SkyConfirm("您确定要保存这位教师的信息吗?"); }
function SkyTeacherregs() { return SkyConfirm("您确定要保存这位学生的信息吗?"); }
function SkyGrade() { return SkyConfirm("您确定要保存这个等级吗?"); }
function SkyContentstudent() { return SkyConfirm("您确定要保存这个评价项目吗?"); }
function SkyContentTeacher() { return SkyConfirm("您确定要保存这个评价项目吗?"); }
function InDateInfo() { return SkyConfirm("评价提交后不能修改,您确定要提交吗?"); }
function SkySaveDB() { return SkyConfirm("您确定要保存这些成绩吗?"); }
function SkySaveDB1() { return SkyConfirm("您确定要填充这一列吗?"); }
function SkySaveDB2() { return SkyConfirm("您确定要填充这一列吗?"); }
function SkySaveDB3() { return SkyConfirm("您确定要计算这一列吗?"); }
function SkySaveDB4() { return SkyConfirm("您确定要计算这一列吗?"); }
function skyterm1() { return SkyConfirm("您确定要增加这个学期吗?"); }
function skyterm2() { return SkyConfirm("您确定要修改这个学期吗?"); }
function SkyDepartMent1() { return SkyConfirm("您确定要增加这个院系吗?"); }
function SkyDepartMent2() { return SkyConfirm("您确定要修改这个院系吗?"); }
function SkyPower1() { return SkyConfirm("您确定要增加这个管理员吗?"); }
function SkyPower2() { return SkyConfirm("您确定要修改这个管理员吗?"); }

// Asks for a date for the text box with this id.
function ShowCalendar(id) {
    var box = document.getElementById(id);
    var value = window.prompt("请输入日期(yyyy-mm-dd):", box.value);
    if (value != null) box.value = value;
}

// Shows the header's software name in the window's title.
function SoftTopParentName(name) {
    (window.parent || window).document.title = name;
}

// Adds a user chosen in the list to the recipients box (comma separated).
function addit(id) {
    var box = document.getElementById("EasyMail_To");
    box.value = box.value == "" ? id : box.value + "," + id;
}
