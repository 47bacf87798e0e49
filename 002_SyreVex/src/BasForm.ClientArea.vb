' Computes the usable size of the main form's MDI area: the client rectangle of FMMain's
' MdiClient, shortened by the menu and status bar heights, stored in PD_SIZE_MAINFORM.
Imports Microsoft.Data.SqlClient
Imports Microsoft.Office.Interop
Imports System.Type
Imports System.Environment
Imports VBBarCode
Imports System.Data.OleDb
Imports WMPLib
Imports System.IO.Ports
Imports VB = Microsoft.VisualBasic
Imports System.Security
Imports WibuCmNET

Partial Module BasForm
	Public Sub PS_CLIENTAREA()
		Dim prmMdiClient As MdiClient = PF_GETMDICLIENT(FMMain)

		PD_SIZE_MAINFORM = prmMdiClient.ClientRectangle.Size
		PD_SIZE_MAINFORM.Height = PD_SIZE_MAINFORM.Height - FMMain.FncMenu.Height - FMMain.SbStatusBar.Height
	End Sub

End Module
