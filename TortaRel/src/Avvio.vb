' Startup splash that connects to the database and routes to the first working form. On load it
' reads the computer name, chooses the database and site, and opens the shared connection cn. It
' then checks the licence, updates tables and reads the client language. Finally it opens the
' company form with full rights when AbilitazioneAccessi is empty, or the About form otherwise,
' and hides itself.
Option Strict Off
Option Explicit On
Imports System.Management
Friend Class Avvio
	Inherits System.Windows.Forms.Form
	Private Declare Function GetComputerName Lib "kernel32.dll"  Alias "GetComputerNameA"(ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
	Dim retval As Integer
	Dim compname As String


    ''' <summary>
    ''' Activated fires each time the form becomes active, so the splash is hidden again whenever it
    ''' regains focus.
    ''' </summary>
    Private Sub Avvio_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.Hide()
    End Sub

    Private Sub Avvio_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The splash shows its message while the connection is made (Load runs before a form is shown).
        Me.Show()



        NomePc = Space(255)
        compname = Space(255)
        retval = GetComputerName(compname, 255)
        ' GetComputerName ends the name with a null character, so Left keeps only the text before
        ' it: for "PC01" followed by Chr(0), InStr gives 5 and Left keeps 4 characters.
        NomePcOri = Microsoft.VisualBasic.Left(compname, InStr(compname, Chr(0)) - 1)
        NomeLink = NomePcOri
        NomePc = Microsoft.VisualBasic.Left(compname, InStr(compname, Chr(0)) - 1)
        NomePc = Controlla_stringa(NomePc)

        Stringa = Leggi_Server()
        Id_DataBase = F_DataBase()
        Id_Azienda = Id_DataBase
        Call Apri_Sede(Id_DataBase)
        Id_TassoUsd = False
        Label1.Text = "DataBase :   " & Nome_Azienda
        Me.Refresh()


        If Nome_Azienda Like "*vellalor*" Then
            Id_TassoUsd = True
        End If

        ' Stops here, before the connection is opened and before either next form is shown.
        If Errore Then Exit Sub

        On Error Resume Next
        cn.Open(Leggi_Server() & "DATABase=" & Nome_Db)
        NomeFolderHq = pathNAME
        IdSedeGlobal()
        Label1.Text = "DataBase :   " & Nome_Azienda
        Close_rrcd()


        ' A True result ends the whole program at once through End.
        If LeggiDataLicenza() Then
            MsgBox("Programma non abilitato, inserire la licenza d'uso!")
            End
        End If
        V_vellalor = F_vellalor()

        Dim work As String = ""
        Id_LinguaClient = F_Lingua(work)


        Me.Refresh()

        On Error Resume Next
        UpdateTables()

        On Error Resume Next
        If Leggi_IndirizzoMdf() Then

        End If

        On Error Resume Next
        Dim WORKSTR As String
        WORKSTR = ""
        Id_LinguaClient = F_Lingua(WORKSTR)

        Dim AccessiVuoti As Boolean = False
        ' Err is cleared so the checks below reflect only this Open; if it fails, AccessiVuoti
        ' stays False and About opens.
        Err.Clear()
        rrcd1.Open("AbilitazioneAccessi", cn, 1, 2)
        On Error Resume Next
        ' EOF right after opening means the table has no rows. The user then gets every right
        ' except AB_Progetta and AB_Disabilita.
        If Err.Number = 0 Then AccessiVuoti = rrcd1.EOF
        If Err.Number = 0 AndAlso AccessiVuoti Then
            Amministratore = True
            AB_Inserisci = True
            AB_Cancella = True
            AB_Iva = True
            AB_Bilancio = True
            AB_DataBilancio = True
            AB_Personale = True
            AB_ArchivioStoria = True
            AB_PFinanza = True
            AB_Synchro = True
            AB_EmettiPagamenti = True
            AB_Progetta = False
            AB_Disabilita = False
            Close_rrcd()
            Avvio_Azienda.Show()
            Me.Hide()
        Else
            Close_rrcd()
            About.Show()
            Me.Hide()
        End If
        Exit Sub
ErrH:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Class
