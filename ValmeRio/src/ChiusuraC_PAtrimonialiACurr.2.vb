' Builds a screen that lists accounts from conti with idmastro 2 or 3, skipping the ids returned
' by a set of helper functions and keeping only accounts with partitadoppia postings after
' Id_DataBilancio. It also fills the project and currency combos and recreates a per-machine work
' table named from NomePc. The form closes at once if either of two account helpers yields
' nothing. F_SaldoDareGV and F_SaldoAvereGV share the module-level sql, cn and rrcd1. rrcd1 must
' be positioned on a row before either is called, and each returns that row's movement total
' before DataFine.
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Math
Imports ADODB

Partial Class ChiusuraC_PAtrimonialiACurr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' DCOr and DcDest are both filled with the same list by CaricaCBValute during Load.
    ''' </summary>
    Public WithEvents DCOr As System.Windows.Forms.ComboBox
    Public WithEvents DcDest As System.Windows.Forms.ComboBox
    Public WithEvents Button1GV As System.Windows.Forms.Button
    Public WithEvents Button8GV As System.Windows.Forms.Button
    ''' <summary>
    ''' Filled during Load with the account query, showing ContoReport plus NomeConto and keeping
    ''' IdConto as the value.
    ''' </summary>
    Public WithEvents DCBItem As System.Windows.Forms.ComboBox
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents DataInizio As System.Windows.Forms.TextBox
    Public WithEvents TassoCambio As System.Windows.Forms.TextBox
    Public WithEvents Label15 As System.Windows.Forms.Label

    Private Sub ChiusuraC_PAtrimonialiACurr_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Reset on every load so values from an earlier use of the form do not carry over.
        C_Progetto = 0
        nr_record = 0

        sql = "SELECT     P.IdConto, P.ContoReport + ' ' + P.NomeConto AS nomeconto"
        sql = sql & vbCrLf & " FROM        conti AS P "
        sql = sql & vbCrLf & " where idmastro between 2 and 3"
        ' Each helper's id is concatenated straight into the SQL, so every helper must return a
        ' number or the statement fails.
        sql = sql & vbCrLf & " and NOT ("
        sql = sql & vbCrLf & " P.IDConto =  " & F_ContoInvii()
        sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfersDaLoco()
        sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfers()
        sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoCreditiDonor()
        sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoCreditiDonorLoco()
        sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoProventiDonor()
        sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoPrestitiAProgetti()
        sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfersDaLoco()
        sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoInviiDaloco()
        sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoInviiTraloco()
        sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoIntroiti()
        sql = sql & vbCrLf & " ) "
        ' EXISTS keeps only accounts with at least one posting strictly after Id_DataBilancio,
        ' with the date formatted by StringaData.
        sql = sql & vbCrLf & " AND Exists (select idconto from Partitadoppia pp where idconto = p.idconto"
        sql = sql & vbCrLf & "              and PP.Datatransazione > " & StringaData(Id_DataBilancio) & ")"
        sql = sql & vbCrLf & " order by  P.ContoReport + ' ' + P.NomeConto"
        CaricaCB(DCBItem, sql, "nomeconto", "IdConto")


        Call CaricaCB(DcProgettoL, "SELECT ID, titolobreve From progetti ORDER BY Titolobreve", "TitoloBreve", "id")


        CaricaCBValute(DCOr)
        CaricaCBValute(DcDest)

        ' From here on, run-time errors are skipped and execution moves to the next line.
        On Error Resume Next


        ' The checkbox is only ever set here, never cleared.
        If F_UsaCaEconomico() Then
            Check2.CheckState = CheckState.Checked
        End If

        On Error Resume Next

        ' The combo is hidden but still receives Id_LinguaClient before
        ' TraduciFormChiusuraC_PAtrimonialiACurr runs.
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient

        TraduciFormChiusuraC_PAtrimonialiACurr()
        CaricaDcSedi()
        ' The name is made per machine: with NomePc "PC01" the table is ChiusuraOngPC01, so
        ' separate machines get separate tables.
        NomeTabellaGv = "ChiusuraOng" & NomePc

        ' On a first run the table does not exist yet; the error from the drop is skipped and the
        ' CREATE below still runs.
        cn.Execute("drop table " & NomeTabellaGv)


        ' The table has an identity key IdTransazione. Amounts use two decimals, TassoReport uses
        ' six, and Spunta defaults to 0.
        sql = "CREATE TABLE [" & NomeTabellaGv & "] ("
        sql = sql & vbCrLf & "  [IdTransazione] [int] IDENTITY (1,1) NOT NULL "
        sql = sql & vbCrLf & " ,  [idgruppo] [int] NULL "
        sql = sql & vbCrLf & " ,  [IDConto] [int] NULL "
        sql = sql & vbCrLf & " ,  [IDContatto] [int] NULL "
        sql = sql & vbCrLf & " ,  [IdValuta] [int] NULL "
        sql = sql & vbCrLf & " ,  [ImportoDepositi] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [ImportoPrelievi] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [EuroDepositi] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [EuroPrelievi] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [DValuta] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [AValuta] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [SaldoDare] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [SaldoAvere] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [TassoReport] [Decimal] (18,6)  NULL "
        sql = sql & vbCrLf & " ,  [IdProgetto] [int] NULL "
        sql = sql & vbCrLf & " ,  [Spunta] [Bit] not NULL default '0' "
        sql = sql & vbCrLf & " ,  [idprogettorendiconto] [int] NULL "
        sql = sql & vbCrLf & " ,  [IdSedeAmm] [int] NULL"
        sql = sql & vbCrLf & " ,  [IdSedeCompetenza] [int] NULL"
        sql = sql & vbCrLf & " ,  [Badge] nvarchar(20) NULL"
        sql = sql & vbCrLf & " ,  [IdValutaDest] [int] NULL "
        sql = sql & vbCrLf & ") "
        EseguiSqlComm(sql)

        ' Only one warning can appear, because the second account is checked only when the first
        ' is present.
        If IsNothing.IsNt(F_IdContoTransitorioE()) Then
            MsgBox(S_WarnTransitorioEco(), vbOKOnly)
            Me.Close()
        ElseIf IsNothing.IsNt(F_IdContoTransitorio()) Then
            MsgBox(S_WarnTransitorioPatr(), vbOKOnly)
            Me.Close()
        Else
        End If

    End Sub

    ''' <summary>
    ''' Keeps the grid 29 px narrower than the form and 45 px above its bottom edge; a form width of
    ''' 800 gives a grid width of 771.
    ''' </summary>
    Private Sub ChiusuraC_PAtrimonialiACurr_Resize(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        DataGridGV.Width = Me.Width - 29
        DataGridGV.Height = Me.Height - DataGridGV.Top - 45
        Label21.Width = Me.Width
        Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
    End Sub

    Private Sub ChiusuraC_PAtrimonialiACurr_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Back_Form()
    End Sub

    ''' <summary>
    ''' Sums depositi minus prelievi over partitadoppia rows matching rrcd1's account, currency,
    ''' group and both sedi, with idprogettorendiconto 10000001. For example, deposits of 500 and
    ''' withdrawals of 200 give 300. It returns 0 when DataFine is empty.
    ''' </summary>
    Private Function F_SaldoDareGV() As Double
        F_SaldoDareGV = 0
        If IsNothing.IsNt(DataFine.Text) Then Exit Function
        sql = "Select sum(importodepositi-importoprelievi) as Valore from partitadoppia P"
        sql = sql & vbCrLf & "       where p.idconto = " & rrcd1.Fields("idconto").Value
        sql = sql & vbCrLf & "       and p.idprogettorendiconto = 10000001"
        sql = sql & vbCrLf & "       and p.idValuta = " & rrcd1.Fields("IdValuta").Value
        sql = sql & vbCrLf & "       and p.idgruppo = " & rrcd1.Fields("IdGruppo").Value
        sql = sql & vbCrLf & "       and p.idsedecompetenza = " & rrcd1.Fields("IdSedeCompetenza").Value
        sql = sql & vbCrLf & "       and p.idsedeamm = " & rrcd1.Fields("IdSedeAmm").Value
        ' The badge and contact filters are added only when rrcd1 has a value; otherwise rows with
        ' any badge or contact are counted. Quotes are doubled, so A'B becomes A''B.
        If Not IsNothing.IsNt(rrcd1.Fields("Badge").Value) Then sql = sql & vbCrLf & "       and p.badge = '" & Replace(rrcd1.Fields("Badge").Value & "", "'", "''") & "'"
        If Not IsNothing.IsNt(rrcd1.Fields("idContatto").Value) Then sql = sql & vbCrLf & "       and p.idcontatto = " & rrcd1.Fields("idContatto").Value

        ' The cut-off is strict, and CDate raises an error if DataFine does not hold a date.
        sql = sql & vbCrLf & " and datatransazione < " & MinoreStringaData(CDate(DataFine.Text))
        Dim rs As Recordset = New Recordset
        rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            ' SUM gives Null when no rows match, and in that case the result stays 0.
            If IsNothing.IsNt(rs.Fields("Valore").Value) = False Then F_SaldoDareGV = rs.Fields("Valore").Value
        End If
        rs.Close()
    End Function


    ''' <summary>
    ''' Uses the same filters as F_SaldoDareGV but sums the Euro columns, so the two results
    ''' describe the same set of rows.
    ''' </summary>
    Private Function F_SaldoAvereGV() As Double
        F_SaldoAvereGV = 0
        If IsNothing.IsNt(DataFine.Text) Then Exit Function
        sql = " Select sum(Eurodepositi-Europrelievi) as Valore from partitadoppia P"
        sql = sql & vbCrLf & "       where p.idconto = " & rrcd1.Fields("idconto").Value
        sql = sql & vbCrLf & "       and p.idprogettorendiconto = 10000001"
        sql = sql & vbCrLf & "       and p.idValuta = " & rrcd1.Fields("IdValuta").Value
        sql = sql & vbCrLf & "       and p.idgruppo = " & rrcd1.Fields("IdGruppo").Value
        sql = sql & vbCrLf & "       and p.idsedecompetenza = " & rrcd1.Fields("IdSedeCompetenza").Value
        sql = sql & vbCrLf & "       and p.idsedeamm = " & rrcd1.Fields("IdSedeAmm").Value
        If Not IsNothing.IsNt(rrcd1.Fields("Badge").Value) Then sql = sql & vbCrLf & "       and p.badge = '" & Replace(rrcd1.Fields("Badge").Value & "", "'", "''") & "'"
        If Not IsNothing.IsNt(rrcd1.Fields("idContatto").Value) Then sql = sql & vbCrLf & "       and p.idcontatto = " & rrcd1.Fields("idContatto").Value
        ' This is the same cut-off as in F_SaldoDareGV, which keeps both totals over identical
        ' postings.
        sql = sql & vbCrLf & " and datatransazione < " & MinoreStringaData(CDate(DataFine.Text))
        Dim rs As Recordset = New Recordset
        rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNothing.IsNt(rs.Fields("Valore").Value) = False Then F_SaldoAvereGV = rs.Fields("Valore").Value
        End If
        rs.Close()
    End Function

End Class
