Partial Public Class Top
Inherits SchoolJwSoft
    
    '''<summary>
    '''LitUser 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents LitUser As Global.System.Web.UI.WebControls.Literal
    
    '''<summary>
    '''LitNewTZ 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents LitNewTZ As Global.System.Web.UI.WebControls.Literal
    
    '''<summary>
    '''LitSoftName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents LitSoftName As Global.System.Web.UI.WebControls.Literal
    
    '''<summary>
    '''LiteralRq 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents LiteralRq As Global.System.Web.UI.WebControls.Literal
    
    '''<summary>
    '''Literalinfo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Literalinfo As Global.System.Web.UI.WebControls.Literal
    
    '''<summary>
    '''LiteralCss 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents LiteralCss As Global.System.Web.UI.WebControls.Literal
    
    '''<summary>
    '''LiteralT 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents LiteralT As Global.System.Web.UI.WebControls.Literal
End Class
