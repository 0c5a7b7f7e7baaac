Partial Public Class Admin_Power

       '''<summary>
       '''LitTitle control.
       '''</summary>
       Protected WithEvents LitTitle As Global.System.Web.UI.WebControls.Literal

       '''<summary>
       '''LiteralFY control.
       '''</summary>
       Protected WithEvents LiteralFY As Global.System.Web.UI.WebControls.Literal

       '''<summary>
       '''DataArtList control.
       '''</summary>
       Protected WithEvents DataArtList As Global.System.Web.UI.WebControls.DataGrid

       '''<summary>
       '''LitFc control.
       '''</summary>
       Protected WithEvents LitFc As Global.System.Web.UI.WebControls.Literal

       '''<summary>
       '''TextBox1 control.
       '''</summary>
       Protected WithEvents TextBox1 As Global.System.Web.UI.WebControls.TextBox

       '''<summary>
       '''BtnSearch control.
       '''</summary>
       Protected WithEvents BtnSearch As Global.System.Web.UI.WebControls.Button

       '''<summary>
       '''BtnDel control.
       '''</summary>
       Protected WithEvents BtnDel As Global.System.Web.UI.WebControls.Button

       '''<summary>
       '''TxtTerm1 control.
       '''</summary>
       Protected WithEvents TxtTerm1 As Global.System.Web.UI.WebControls.TextBox

       '''<summary>
       '''TxtShowID1 control.
       '''</summary>
       Protected WithEvents TxtShowID1 As Global.System.Web.UI.WebControls.TextBox

       '''<summary>
       '''TxtTerm2 control.
       '''</summary>
       Protected WithEvents TxtTerm2 As Global.System.Web.UI.WebControls.TextBox

       '''<summary>
       '''TxtShowID2 control.
       '''</summary>
       Protected WithEvents TxtShowID2 As Global.System.Web.UI.WebControls.TextBox

       '''<summary>
       '''Btn1 control.
       '''</summary>
       Protected WithEvents Btn1 As Global.System.Web.UI.WebControls.Button

       '''<summary>
       '''Btn2 control.
       '''</summary>
       Protected WithEvents Btn2 As Global.System.Web.UI.WebControls.Button

       '''<summary>
       '''LiteralScript control.
       '''</summary>
       Protected WithEvents LiteralScript As Global.System.Web.UI.WebControls.Literal

       '''<summary>
       '''DropUserType1 control.
       '''</summary>
       Protected WithEvents DropUserType1 As Global.System.Web.UI.WebControls.DropDownList

       '''<summary>
       '''DropUserType2 control.
       '''</summary>
       Protected WithEvents DropUserType2 As Global.System.Web.UI.WebControls.DropDownList

#Region " Web 窗体设计器生成的代码 "

       Private designerPlaceholderDeclaration As System.Object

       <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

       End Sub

#End Region
   End Class
