' Designer-generated partial Windows Forms form that holds only an unassigned component container.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

End Class
