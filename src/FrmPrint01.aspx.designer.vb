Option Strict On
Option Explicit On


Partial Public Class FrmPrint01

    '''<summary>
    '''form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改它之前，請先將欄位宣告從設計工具檔移到程式碼後置檔。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Table1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改它之前，請先將欄位宣告從設計工具檔移到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Table1 As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''UCSelect 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改它之前，請先將欄位宣告從設計工具檔移到程式碼後置檔。
    '''</remarks>
    Protected WithEvents UCSelect As Global.System.Web.UI.UserControl

    '''<summary>
    '''UCGroup 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改它之前，請先將欄位宣告從設計工具檔移到程式碼後置檔。
    '''</remarks>
    Protected WithEvents UCGroup As Global.System.Web.UI.UserControl

    '''<summary>
    '''UCOrder 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改它之前，請先將欄位宣告從設計工具檔移到程式碼後置檔。
    '''</remarks>
    Protected WithEvents UCOrder As Global.System.Web.UI.UserControl

    '''<summary>
    '''UCWhere 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改它之前，請先將欄位宣告從設計工具檔移到程式碼後置檔。
    '''</remarks>
    Protected WithEvents UCWhere As Global.System.Web.UI.UserControl

    '''<summary>
    '''Table2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改它之前，請先將欄位宣告從設計工具檔移到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Table2 As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''BtnList 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改它之前，請先將欄位宣告從設計工具檔移到程式碼後置檔。
    '''</remarks>
    Protected WithEvents BtnList As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''BtnPrint 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改它之前，請先將欄位宣告從設計工具檔移到程式碼後置檔。
    '''</remarks>
    Protected WithEvents BtnPrint As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''CBDownLoad 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改它之前，請先將欄位宣告從設計工具檔移到程式碼後置檔。
    '''</remarks>
    Protected WithEvents CBDownLoad As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''GridView1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改它之前，請先將欄位宣告從設計工具檔移到程式碼後置檔。
    '''</remarks>
    Protected WithEvents GridView1 As Global.System.Web.UI.WebControls.GridView
End Class
