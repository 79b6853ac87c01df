' On load, the form stores its icon for shared use, shows the version as its title, sets the user
' tag, then calls Main.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class FCS_GARREREL
	Inherits System.Windows.Forms.Form

Private Sub MDIForm1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		App_Icon = Me.Icon
	ShownProgramVersion = "V197"
        Me.Text = ShownProgramVersion
        PROG_USER = "GARREREL"
        Main()
End Sub
End Class
