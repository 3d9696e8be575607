Partial Public Class ucRegistrosSalida

    Friend WithEvents lgFiltros As Global.DevExpress.Xpf.LayoutControl.LayoutGroup

    Friend WithEvents liFechaInicial As Global.tsWPF.tsLayoutItem

    Friend WithEvents teFechaInicial As Global.DevExpress.Xpf.Editors.DateEdit

    Friend WithEvents liFechaFinal As Global.tsWPF.tsLayoutItem

    Friend WithEvents teFechaFinal As Global.DevExpress.Xpf.Editors.DateEdit

    Friend WithEvents ceBuscarEnContenido As Global.DevExpress.Xpf.Editors.CheckEdit

    Public WithEvents teBusqueda As Global.DevExpress.Xpf.Editors.TextEdit

    Friend WithEvents tbCamposBusqueda As Global.System.Windows.Controls.TextBlock

    Friend WithEvents btBuscar As Global.System.Windows.Controls.Button

    Friend WithEvents gc As Global.tsWPF.tsGridControl

    Friend WithEvents tv As Global.tsWPF.tsTableView
End Class
