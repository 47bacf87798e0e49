Imports System.Data.OleDb

''' <summary>
''' The globals that MiteNor and SyreVex share (SyreVex compiles this file too and adds the rest of
''' its BasConst in 002_SyreVex/src/BasConst.vb).
''' </summary>
Partial Module basConst

    Public PD_FILEVERSION As String
    Public PD_APPTITLE As String
    Public PD_FONT_POPUP As Font

    Public PD_SYSTEM_SETTING As T_SYSTEM_SETTING

    ''' <summary>
    ''' The four databases of basOledb and basFile: prData/No_Mdb 0 = data, 1 = work, 2 = support
    ''' (_hojyo.mdb), 3 = postal (_MailFile.mdb). The connections exist from the start, as the code
    ''' reads their ConnectionString before it first opens them; the commands are made by the opener.
    ''' </summary>
    Public PD_connection_DATA As New OleDbConnection
    Public PD_command_DATA As OleDbCommand
    Public PD_connection_WORK As New OleDbConnection
    Public PD_command_WORK As OleDbCommand
    Public PDCONNECTION_HOJYO As New OleDbConnection
    Public PDCOMMAND_HOJYO As OleDbCommand
    Public PDCONNECTION_POST As New OleDbConnection
    Public PDCOMMAND_POST As OleDbCommand
    Public PD_SQLWORK As String

    Partial Structure T_SYSTEM_SETTING
        Dim sSettingXML As String
        Dim sDataFolder As String
        Dim sMdbName As String
    End Structure

    ''' <summary>
    ''' A ComboBox item: the Index attribute (or number) it stands for and the text it shows.
    ''' </summary>
    Public Class CL_COMBOCOLUMN
        Public CL_COMBOCOLUMN_INDEX As Integer
        Public CL_COMBOCOLUMN_STRING As String

        Public Sub New(ByVal index As Integer, ByVal text As String)
            CL_COMBOCOLUMN_INDEX = index
            CL_COMBOCOLUMN_STRING = text
        End Sub

        Public Overrides Function ToString() As String
            Return CL_COMBOCOLUMN_STRING
        End Function
    End Class

End Module
