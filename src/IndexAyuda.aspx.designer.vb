Partial Public Class IndexAyuda

    '''<summary>
    '''lblUsuario control.
    '''</summary>
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''hlModulo1 control.
    '''</summary>
    Protected WithEvents hlModulo1 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''ImgModulo1 control.
    '''</summary>
    Protected WithEvents ImgModulo1 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''lblModulo1 control.
    '''</summary>
    Protected WithEvents lblModulo1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgModulo2 control.
    '''</summary>
    Protected WithEvents ImgModulo2 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''hlModulo2 control.
    '''</summary>
    Protected WithEvents hlModulo2 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lblModulo2 control.
    '''</summary>
    Protected WithEvents lblModulo2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgModulo3 control.
    '''</summary>
    Protected WithEvents ImgModulo3 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''hlModulo3 control.
    '''</summary>
    Protected WithEvents hlModulo3 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lblModulo3 control.
    '''</summary>
    Protected WithEvents lblModulo3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgModulo4 control.
    '''</summary>
    Protected WithEvents ImgModulo4 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''hlModulo4 control.
    '''</summary>
    Protected WithEvents hlModulo4 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lblModulo4 control.
    '''</summary>
    Protected WithEvents lblModulo4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgModulo5 control.
    '''</summary>
    Protected WithEvents ImgModulo5 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''hlModulo5 control.
    '''</summary>
    Protected WithEvents hlModulo5 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lblModulo5 control.
    '''</summary>
    Protected WithEvents lblModulo5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgModulo6 control.
    '''</summary>
    Protected WithEvents ImgModulo6 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''hlModulo6 control.
    '''</summary>
    Protected WithEvents hlModulo6 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lblModulo6 control.
    '''</summary>
    Protected WithEvents lblModulo6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgModulo7 control.
    '''</summary>
    Protected WithEvents ImgModulo7 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''hlModulo7 control.
    '''</summary>
    Protected WithEvents hlModulo7 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lblModulo7 control.
    '''</summary>
    Protected WithEvents lblModulo7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgModulo8 control.
    '''</summary>
    Protected WithEvents ImgModulo8 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''hlModulo8 control.
    '''</summary>
    Protected WithEvents hlModulo8 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lblModulo8 control.
    '''</summary>
    Protected WithEvents lblModulo8 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''hlModulo9 control.
    '''</summary>
    Protected WithEvents hlModulo9 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lblModulo9 control.
    '''</summary>
    Protected WithEvents lblModulo9 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImgModulo9 control.
    '''</summary>
    Protected WithEvents ImgModulo9 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''ImgModulo0 control.
    '''</summary>
    Protected WithEvents ImgModulo0 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''hlModulo0 control.
    '''</summary>
    Protected WithEvents hlModulo0 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lblModulo0 control.
    '''</summary>
    Protected WithEvents lblModulo0 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtIDModulo0 control.
    '''</summary>
    Protected WithEvents txtIDModulo0 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDSistema0 control.
    '''</summary>
    Protected WithEvents txtIDSistema0 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDSistema1 control.
    '''</summary>
    Protected WithEvents txtIDSistema1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDModulo1 control.
    '''</summary>
    Protected WithEvents txtIDModulo1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDSistema2 control.
    '''</summary>
    Protected WithEvents txtIDSistema2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDSistema3 control.
    '''</summary>
    Protected WithEvents txtIDSistema3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDSistema4 control.
    '''</summary>
    Protected WithEvents txtIDSistema4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDSistema5 control.
    '''</summary>
    Protected WithEvents txtIDSistema5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDSistema6 control.
    '''</summary>
    Protected WithEvents txtIDSistema6 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDSistema7 control.
    '''</summary>
    Protected WithEvents txtIDSistema7 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDSistema8 control.
    '''</summary>
    Protected WithEvents txtIDSistema8 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDSistema9 control.
    '''</summary>
    Protected WithEvents txtIDSistema9 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDModulo2 control.
    '''</summary>
    Protected WithEvents txtIDModulo2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDModulo3 control.
    '''</summary>
    Protected WithEvents txtIDModulo3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDModulo4 control.
    '''</summary>
    Protected WithEvents txtIDModulo4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDModulo5 control.
    '''</summary>
    Protected WithEvents txtIDModulo5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDModulo6 control.
    '''</summary>
    Protected WithEvents txtIDModulo6 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDModulo7 control.
    '''</summary>
    Protected WithEvents txtIDModulo7 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDModulo8 control.
    '''</summary>
    Protected WithEvents txtIDModulo8 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtIDModulo9 control.
    '''</summary>
    Protected WithEvents txtIDModulo9 As Global.System.Web.UI.WebControls.TextBox
End Class
