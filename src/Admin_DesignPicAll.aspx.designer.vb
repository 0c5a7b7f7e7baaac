Option Strict On
Option Explicit On

Partial Public Class Admin_DesignPicAll

    '''<summary>
    '''RadList 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RadList As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''BtnOk 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BtnOk As Global.System.Web.UI.WebControls.Button
End Class
