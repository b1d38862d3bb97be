' Aggiorna rebuilds double-entry ledger rows in partitadoppia from the temporary table TempLgg,
' whose name is suffixed with ApriDbSede.NomePc. For each distinct pair of origin transaction and
' origin site, it takes a new transaction number and links it to that origin in
' PartitaDoppiaRipartizioni. It copies the origin's reporting project and sites, then writes two
' opposite rows for each summed line, all under the new number. MemorizzaContabilità runs after
' each pair. At the end, temp rows with numerotransazione -2 go one by one to
' MemorizzaSopravvenienza. The work shares the form-level recordsets rrcd0 to rrcd5 and rcd over
' connection cn.
Imports System.Data.DataRowCollection
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Math
Imports System.Data.OleDb
Imports System.Management
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices.Marshal


Partial Friend Class M_ConciliaBadge
    Inherits System.Windows.Forms.Form


    Sub Aggiorna()

        ' Each row of rrcd0 is one origin group, and rows with numerotransazioneorigine 0 or below
        ' are left out. The arguments 1, 2 are the ADO keyset cursor and pessimistic lock, which
        ' let the code read RecordCount and move back and forth.
        rrcd0.Open("Select numerotransazioneorigine, idsedeorigine from TempLgg" + ApriDbSede.NomePc + " where numerotransazioneorigine > 0 group by numerotransazioneorigine, idsedeorigine", cn, 1, 2)
        ' When there are no origin groups, the ledger pass is skipped and control goes straight to
        ' the sopravvenienza pass after the label.
        If rrcd0.EOF Then
        Else
            Passi = 0
            Absolute_Positione = 0
            ProgressBar1.Visible = True
            If Not rrcd0.EOF Then
                ' The code moves to the last row before reading RecordCount so the count is filled
                ' in, then MoveFirst goes back so the loop starts at the first group.
                rrcd0.MoveLast()
                ' Passi is the progress step, one share of the bar for each origin group. For
                ' example, Maximum 100 with 4 groups gives 25.
                Passi = ProgressBar1.Maximum / rrcd0.RecordCount
                rrcd0.MoveFirst()
            End If

            While Not rrcd0.EOF
stoAggiorna:
                ' AggiornaProgressivoPrimaNota puts a new transaction number into iii. The GoTo
                ' asks again until IsNt(iii) is False, and only then is the number kept in
                ' N_Storno.
                AggiornaProgressivoPrimaNota(iii)
                If IsNt(iii) Then GoTo stoAggiorna
                N_Storno = iii

                ' The origin pair is kept in Controlla_correzione_Buste fields. The queries below
                ' read it, and each row's Ref_Nr reads it too.
                Controlla_correzione_Buste.N_transizioneRipartita = rrcd0.Fields("Numerotransazioneorigine").Value
                Controlla_correzione_Buste.Sede_PassaggioRipartita = rrcd0.Fields("idsedeorigine").Value

                sql = " Select * from  PartitaDoppiaRipartizioni"
                sql = sql + vbCrLf + " where "
                sql = sql + vbCrLf + " numerotransazione = " & iii
                sql = sql + vbCrLf + " and idsede =" & Identificasede.Id_SedeGlobale
                sql = sql + vbCrLf + " and NumeroTransazioneOrigine = " & Controlla_correzione_Buste.N_transizioneRipartita
                sql = sql + vbCrLf + " and IdSedeOrigine = " & Controlla_correzione_Buste.Sede_PassaggioRipartita
                ' This looks up the link between the new transaction and its origin for the
                ' current site.
                rrcd3.Open(sql, cn, 1, 2)

                ' The link row is added only when it is missing, so the same pair is never linked
                ' twice under this number.
                If rrcd3.EOF Then
                    rrcd3.AddNew()
                    rrcd3.Fields("numerotransazione").Value = iii
                    rrcd3.Fields("idsede").Value = Identificasede.Id_SedeGlobale
                    rrcd3.Fields("Numerotransazioneorigine").Value = Controlla_correzione_Buste.N_transizioneRipartita
                    rrcd3.Fields("idsedeorigine").Value = Controlla_correzione_Buste.Sede_PassaggioRipartita
                    rrcd3.Update()
                End If
                rrcd3.Close()

                'CORREZIONE PER VEDERE SE ARRIVANO CORRETTAMENTE LA SEDE E PROGETTI RENDICONTO A FINANZATORI.
                sql = "select "
                sql = sql + vbCrLf + " idprogettorendiconto,"
                sql = sql + vbCrLf + " idsedecompetenza,"
                sql = sql + vbCrLf + " idsedeamm "
                sql = sql + vbCrLf + " from partitadoppia "
                sql = sql + vbCrLf + " where numerotransazione = " & Controlla_correzione_Buste.N_transizioneRipartita
                sql = sql + vbCrLf + "  and idsede = " & Controlla_correzione_Buste.Sede_PassaggioRipartita
                sql = sql + vbCrLf + " group by "
                sql = sql + vbCrLf + " idprogettorendiconto,"
                sql = sql + vbCrLf + " idsedecompetenza,"
                sql = sql + vbCrLf + " idsedeamm "
                ' This reads the reporting project, competence site and administrative site of the
                ' origin transaction. Because of the grouping, each distinct combination is one
                ' row, and only the first row is used.
                rrcd5.Open(sql, cn, 1, 2)

                If Not rrcd5.EOF Then
                    Id_Progetto = rrcd5.Fields("idprogettorendiconto").Value
                    C_SedeC = rrcd5.Fields("idsedecompetenza").Value
                    C_SedeAmm = rrcd5.Fields("idsedeamm").Value
                Else
                    ' If the origin transaction is not found in partitadoppia, fixed values are
                    ' used instead for project and both sites.
                    Id_Progetto = 10000001
                    C_SedeC = 1
                    C_SedeAmm = 1
                End If
                rrcd5.Close()

                Tbloutput1 = "select * from partitadoppia where idtransazione =0"
                ' rrcd4 is opened with a filter on idtransazione 0 and is then used only to append
                ' new rows with AddNew.
                rrcd4.Open(Tbloutput1, cn, 1, 2)

                sql = "SELECT "
                sql = sql + vbCrLf + " sum(Eurodepositi) as Eurodepositi, "
                sql = sql + vbCrLf + " sum(europrelievi) as Europrelievi,  "

                sql = sql + vbCrLf + " sum(Importodepositi) as Importodepositi, "
                sql = sql + vbCrLf + " sum(Importoprelievi) as Importoprelievi,  "

                sql = sql + vbCrLf + " Description, "
                sql = sql + vbCrLf + " IdValuta, "
                sql = sql + vbCrLf + " Idconto, "
                sql = sql + vbCrLf + " IdGruppo"

                sql = sql + vbCrLf + " FROM templgg" & ApriDbSede.NomePc
                sql = sql + vbCrLf + " where  numerotransazioneorigine = " & Controlla_correzione_Buste.N_transizioneRipartita
                sql = sql + vbCrLf + " and idsedeorigine = " & Controlla_correzione_Buste.Sede_PassaggioRipartita

                sql = sql + vbCrLf + " Group by "
                sql = sql + vbCrLf + " Description, "
                sql = sql + vbCrLf + " IdValuta, "
                sql = sql + vbCrLf + " Idconto, "
                sql = sql + vbCrLf + " IdGruppo"

                ' The amounts of the current origin are summed for each Description, IdValuta,
                ' Idconto and IdGruppo. Each summed row then gives two ledger rows.
                rcd.Open(sql, cn, 1, 2)

                While Not rcd.EOF
                    rrcd4.AddNew()

                    ' Both rows take their transaction date, invoice date and report date from the
                    ' form's text boxes, so those boxes must hold values the date columns accept.
                    rrcd4.Fields("dataTransazione").Value = DataOrigine.Text
                    rrcd4.Fields("dataFattura").Value = DataOrigine.Text
                    rrcd4.Fields("DataReport").Value = DatareportOrigine.Text

                    rrcd4.Fields("Description").Value = rcd.Fields("Description").Value

                    rrcd4.Fields("importodepositi").Value = rcd.Fields("importodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rcd.Fields("importoprelievi").Value

                    rrcd4.Fields("eurodepositi").Value = rcd.Fields("eurodepositi").Value
                    rrcd4.Fields("europrelievi").Value = rcd.Fields("europrelievi").Value

                    ' A negative amount on one side is moved to the other side as a positive
                    ' amount, and the net (deposits minus withdrawals) stays the same. For
                    ' example, depositi -30 and prelievi -50 become depositi 20 and prelievi 0.
                    ' Depositi 100 and prelievi -20 become depositi 120 and prelievi 0.
                    If rrcd4.Fields("europrelievi").Value < 0 Then
                        rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("eurodepositi").Value - rrcd4.Fields("europrelievi").Value
                        rrcd4.Fields("europrelievi").Value = 0
                    End If
                    If rrcd4.Fields("eurodepositi").Value < 0 Then
                        rrcd4.Fields("europrelievi").Value = rrcd4.Fields("europrelievi").Value - rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("eurodepositi").Value = 0
                    End If

                    ' The same sign rule is used on the amounts in the transaction currency.
                    If rrcd4.Fields("importoprelievi").Value < 0 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importodepositi").Value - rrcd4.Fields("importoprelievi").Value
                        rrcd4.Fields("importoprelievi").Value = 0
                    End If
                    If rrcd4.Fields("importodepositi").Value < 0 Then
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importoprelievi").Value - rrcd4.Fields("importodepositi").Value
                        rrcd4.Fields("importodepositi").Value = 0
                    End If

                    rrcd4.Fields("IdValuta").Value = rcd.Fields("IdValuta").Value

                    rrcd4.Fields("idContatto").Value = 0
                    rrcd4.Fields("Ref_Nr").Value = Ref_Nr.Text
                    ' The second assignment replaces the first. The stored value is the origin
                    ' transaction number, a space and the Ref_Nr text, for example "345 ABC".
                    rrcd4.Fields("Ref_Nr").Value = Controlla_correzione_Buste.N_transizioneRipartita & " " & Ref_Nr.Text

                    ' The first row is posted to the account returned by F_ProgettiCreditiOng. Its
                    ' group and project are looked up from that account, not taken from the temp
                    ' table.
                    rrcd4.Fields("idconto").Value = F_ProgettiCreditiOng()
                    rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                    rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

                    rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
                    ' Both rows get the same new number iii, so each origin group becomes one
                    ' transaction.
                    rrcd4.Fields("numerotransazione").Value = iii


                    rrcd4.Fields("idprogettorendiconto").Value = Id_Progetto
                    rrcd4.Fields("idsedeamm").Value = C_SedeAmm
                    rrcd4.Fields("idsedecompetenza").Value = C_SedeC


                    ' Badge is written only for accounts that F_UsaBadge accepts. Otherwise the
                    ' column is not set.
                    If F_UsaBadge(rrcd4.Fields("idconto").Value) Then rrcd4.Fields("Badge").Value = P_Badge

                    rrcd4.Fields("Spunta").Value = 0
                    rrcd4.Fields("definito").Value = 0
                    rrcd4.Fields("Correzione").Value = 0
                    rrcd4.Fields("QuotaDeduzione").Value = 0
                    ' ************ Colonne Valuta *****************
                    On Error Resume Next
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0

                    ' For currency 1001, the transaction-currency amounts are overwritten with the
                    ' euro amounts. This happens after the sign rule, so both pairs match.
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                    End If

                    rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                    rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                    On Error GoTo 0

                    ' ************ Fine Colonne Valuta *****************
                    rrcd4.Update()

                    rrcd4.AddNew()

                    rrcd4.Fields("dataTransazione").Value = DataOrigine.Text
                    rrcd4.Fields("dataFattura").Value = DataOrigine.Text
                    rrcd4.Fields("DataReport").Value = DatareportOrigine.Text

                    rrcd4.Fields("Description").Value = rcd.Fields("Description").Value

                    ' The second row is the opposite entry. Deposits and withdrawals are swapped
                    ' from the summed values, so the two rows balance.
                    rrcd4.Fields("importodepositi").Value = rcd.Fields("importoprelievi").Value  ' CreditoBp
                    rrcd4.Fields("importoprelievi").Value = rcd.Fields("importodepositi").Value  ' DebitoBp

                    rrcd4.Fields("eurodepositi").Value = rcd.Fields("europrelievi").Value
                    rrcd4.Fields("europrelievi").Value = rcd.Fields("eurodepositi").Value

                    ' The sign rule runs again after the swap. For example, summed europrelievi
                    ' -40 arrives here as eurodepositi -40 and ends as europrelievi 40.
                    If rrcd4.Fields("europrelievi").Value < 0 Then
                        rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("eurodepositi").Value - rrcd4.Fields("europrelievi").Value
                        rrcd4.Fields("europrelievi").Value = 0
                    End If
                    If rrcd4.Fields("eurodepositi").Value < 0 Then
                        rrcd4.Fields("europrelievi").Value = rrcd4.Fields("europrelievi").Value - rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("eurodepositi").Value = 0
                    End If

                    If rrcd4.Fields("importoprelievi").Value < 0 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importodepositi").Value - rrcd4.Fields("importoprelievi").Value
                        rrcd4.Fields("importoprelievi").Value = 0
                    End If
                    If rrcd4.Fields("importodepositi").Value < 0 Then
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importoprelievi").Value - rrcd4.Fields("importodepositi").Value
                        rrcd4.Fields("importodepositi").Value = 0
                    End If

                    rrcd4.Fields("Spunta").Value = 0
                    rrcd4.Fields("definito").Value = 0
                    rrcd4.Fields("Correzione").Value = 0
                    rrcd4.Fields("IdValuta").Value = rcd.Fields("IdValuta").Value
                    rrcd4.Fields("idContatto").Value = 0
                    rrcd4.Fields("Ref_Nr").Value = Ref_Nr.Text
                    rrcd4.Fields("Ref_Nr").Value = Controlla_correzione_Buste.N_transizioneRipartita & " " & Ref_Nr.Text

                    ' Unlike the first row, the opposite entry keeps the original account and
                    ' group from the temp table. Only the project is looked up from the account.
                    rrcd4.Fields("idconto").Value = rcd.Fields("idconto").Value
                    rrcd4.Fields("IdGruppo").Value = rcd.Fields("IdGruppo").Value
                    rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                    rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
                    rrcd4.Fields("numerotransazione").Value = iii


                    rrcd4.Fields("idprogettorendiconto").Value = Id_Progetto
                    rrcd4.Fields("idsedeamm").Value = C_SedeAmm
                    rrcd4.Fields("idsedecompetenza").Value = C_SedeC

                    If F_UsaBadge(rrcd4.Fields("idconto").Value) Then rrcd4.Fields("Badge").Value = P_Badge


                    rrcd4.Fields("QuotaDeduzione").Value = 0
                    ' ************ Colonne Valuta *****************
                    On Error Resume Next
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0

                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                    End If

                    rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                    rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                    On Error GoTo 0
                    ' ************ Fine Colonne Valuta *****************
                    rrcd4.Update()

                    'barra di caricamento
                    If Passi + Absolute_Positione < ProgressBar1.Maximum Then
                        Absolute_Positione = Passi + Absolute_Positione
                    End If
                    ProgressBar1.Value = Absolute_Positione
                    rcd.MoveNext()
                End While
                rcd.Close()
                rrcd4.Close()
                ' The bar goes back to zero after each origin group.
                ProgressBar1.Value = 0
                ' MemorizzaContabilità runs once for each origin group, after both rows of every
                ' summed line have been written and rrcd4 is closed.
                MemorizzaContabilità()
                rrcd0.MoveNext()
            End While
            ProgressBar1.Visible = False
        End If

stoSTornoRipartita:

        ' rrcd0 is opened again right after this. An ADO recordset cannot be opened while it is
        ' still open, so Close_rrcd must have released it first.
        Close_rrcd()

        ' Temp rows marked with numerotransazione -2 are handled apart from the origin groups, one
        ' MemorizzaSopravvenienza call for each row.
        rrcd0.Open("Select * from TempLgg" & ApriDbSede.NomePc & " where numerotransazione =-2", cn, 1, 2)
        While Not rrcd0.EOF
            MemorizzaSopravvenienza()
            rrcd0.MoveNext()
        End While
        Close_rrcd()

        Exit Sub
NoMemTransitorio:
        ' Resume goes on at stoSTornoRipartita, so after an error sent to this label the
        ' sopravvenienza pass still runs.
        Resume stoSTornoRipartita
        Command1_Click(Command1, New EventArgs())

    End Sub
End Class
