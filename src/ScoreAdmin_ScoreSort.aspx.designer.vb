Option Strict On
Option Explicit On


Partial Public Class ScoreAdmin_ScoreSort

    '''<summary>
    '''LitTitle 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents LitTitle As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''LiteralFY 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents LiteralFY As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''DataArtList 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents DataArtList As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''LitFc 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents LitFc As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''TextBox1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TextBox1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''BtnSearch 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BtnSearch As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''LiteralScript 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents LiteralScript As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''LiteralNum 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents LiteralNum As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''LiteralClass 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents LiteralClass As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''LiteralTerm 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents LiteralTerm As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''LiteralTeacher 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents LiteralTeacher As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''LiteralfName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents LiteralfName As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''LiteralYx 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents LiteralYx As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''BtnExecl 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BtnExecl As Global.System.Web.UI.WebControls.Button
End Class
