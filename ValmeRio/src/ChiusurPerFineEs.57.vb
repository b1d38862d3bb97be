' Sets up the closing screen for one machine and then fills it. The handler shows the debit and
' credit accounts and clears the currency fields, then checks both dates. It drops and recreates a
' working table named after NomePc. It then calls CaricaChiusureCaONG, CalcolaTotaliCaOng and
' RidimensionaCaONG in that order.
Imports ADODB
Imports System.Data.SqlClient
Imports System.Data.OleDb
Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form


    Private Sub Button36_Click(sender As System.Object, e As System.EventArgs) Handles Button36.Click

        ' Errors are ignored up to the date checks, so a failing account lookup does not stop the
        ' handler.
        On Error Resume Next
        C_DebitCaOng = F_IdContoTransitorioE()
        C_CreditCaOng = F_ProgettiCreditiOng()
        DebitCaOng.Text = CaricaValore("conti", "ContoReport+' '+Nomeconto", "IdConto", C_DebitCaOng)
        CreditCaOng.Text = CaricaValore("conti", "ContoReport+' '+Nomeconto", "IdConto", C_CreditCaOng)
        C_valuta = 0
        DataValute.Text = ""
        If V_vellalor = True Then

        End If


        ' The end date is checked before the start date. If both are wrong, only DataFine gets
        ' focus and no table is built.
        If IsNt(DataFine.Text) Or IsDate(DataFine.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus()
            Exit Sub
        End If

        If IsNt(DataInizio.Text) Or IsDate(DataInizio.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            DataInizio.Focus()
            Exit Sub
        End If

        On Error Resume Next

        Cursor = Cursors.AppStarting

        'Se la tabella temporanea è già presente la elimino
        NomeTabellaCaONG = "ChiusuraCaONG" & NomePc

        ' Runs under Resume Next, so a missing table on first use is not an error. The NomePc
        ' suffix gives each machine its own table.
        cn.Execute("drop table [" & NomeTabellaCaONG & "]")


        On Error GoTo L0
        ' codice per la creazione della tabella ripartizione e partite CaONG

        sql = "CREATE TABLE [" & NomeTabellaCaONG & "] ("
        sql = sql & vbCrLf & "  [ID] [int] IDENTITY (1,1) NOT NULL "
        sql = sql & vbCrLf & ",  [Sel] [Bit] not NULL default '0' "
        sql = sql & vbCrLf & ",  [SaldoOneri] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & ",  [SaldoOneriE] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & ",  [GrandTot] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & ",  [GrandTotE] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & ",  [Totale] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & ",  [TotaleE] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & ",  [Prop] [Decimal] (18,6)  NULL "
        sql = sql & vbCrLf & ",  [PropE] [Decimal] (18,6)  NULL "
        sql = sql & vbCrLf & ",  [SaldoEnter] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & ",  [SaldoEnterE] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & ",  [IsoValuta] nvarchar(5)  NULL "
        sql = sql & vbCrLf & ",  [IdProgetto] [int] NULL "
        sql = sql & vbCrLf & ",  [IdValuta] [int] NULL "
        sql = sql & vbCrLf & ",  [IdSedeCompetenza] [int] NULL"
        sql = sql & vbCrLf & ",  [IdContoOneri] [int] NULL "
        sql = sql & vbCrLf & ",  [Loco] Bit not NULL default '0'  "
        sql = sql & vbCrLf & ") "

        ' The table must exist before the three calls below, which fill it, total it and resize
        ' the view.
        EseguiSqlComm(sql)


        CaricaChiusureCaONG()
        CalcolaTotaliCaOng()
        RidimensionaCaONG()

        Cursor = Cursors.Default


        Exit Sub
' Shows the error and saves the failing sql text. It then resumes at the next statement, so later
' steps still run after a failure.
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub


End Class
