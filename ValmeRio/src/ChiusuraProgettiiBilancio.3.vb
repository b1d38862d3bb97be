' Closes the income accounts of co-financed projects for the period from DataInizio to
' DataChiusura. Chiudi_proventiSpecifici sums euro withdrawals minus deposits in partitadoppia for
' six income accounts, grouped by account and project. For each group it posts two rows through
' rrcd4 that share one transaction number: an offsetting row on the income account and a counter
' row on the matching Id_PatrApporto account. The routine relies on the shared connection cn and
' the form-level fields sql, Stringa and C_SedeCompetenza.
Imports System.Data.SqlClient

Imports System.Management
Imports System.Data.OleDb
Partial Class ChiusuraProgettiiBilancio
    Inherits System.Windows.Forms.Form
    Private Sub Chiudi_proventiSpecifici()
        Dim NumReg As Double
        ' Both dates must be present and parse as dates. Otherwise the routine returns silently
        ' and writes nothing.
        If IsNt(DataChiusura.Text) Then
            Exit Sub
        End If
        If Not IsDate(DataChiusura.Text) Then
            Exit Sub
        End If
        If IsNt(DataInizio.Text) Then
            Exit Sub
        End If
        If Not IsDate(DataInizio.Text) Then
            Exit Sub
        End If
        ' devo verificare solo quelli co-finanziati

        sql = " select"
        sql += vbCrLf & " idconto,"
        sql += vbCrLf & " idprogettorendiconto,"
        ' Nets each group as withdrawals minus deposits in euro. For example, 800 withdrawn and
        ' 300 deposited gives Proventi = 500.
        sql += vbCrLf & " sum (Europrelievi-eurodepositi) as Proventi"
        sql += vbCrLf & " from partitadoppia inner join AreaBilProgetti on AreaBilProgetti.idprogetto =partitadoppia.idprogettorendiconto"
        sql += vbCrLf & " where "
        ' Only projects whose cofin is neither 0 nor NULL are included.
        sql += vbCrLf & " not  (AreaBilProgetti.cofin = 0 or  AreaBilProgetti.cofin is null)"
        sql += vbCrLf & " and ("
        ' SQL BETWEEN includes both ends, so movements dated on DataInizio and on DataChiusura are
        ' both counted.
        sql += vbCrLf & "datatransazione between"
        'mese primo 
        sql += StringaData(CDate(DataInizio.Text))
        'mese secondo 
        sql += vbCrLf & " and"
        sql += StringaData(CDate(DataChiusura.Text))
        sql += vbCrLf & ")"
        ' solo conti con movimenti da togliere 
        sql += vbCrLf & " and"
        sql += vbCrLf & "("
        ' Each of the six account ids must have a matching Case in the Select Case below so that
        ' the counter row gets its account.
        sql += vbCrLf & "idconto = " & Id_ContoProventiCParte()
        sql += vbCrLf & "or"
        sql += vbCrLf & "idconto = " & Id_ContoProventiOng()
        sql += vbCrLf & "or"
        sql += vbCrLf & "idconto = " & Id_ContoProventiOngValorizzati()
        sql += vbCrLf & "or"
        sql += vbCrLf & "idconto = " & Id_ContoProventiTerzi()
        sql += vbCrLf & "or"
        sql += vbCrLf & "idconto = " & Id_ContoProventiDonor()
        sql += vbCrLf & "or"
        sql += vbCrLf & "idconto = " & Id_ContoContributiPrivatiVincolati()
        sql += vbCrLf & ")"
        'raggruppato per conto e progetto / sede
        sql += vbCrLf & "Group by"
        sql += vbCrLf & "idconto,"
        sql += vbCrLf & "idprogettorendiconto"

        ' The rows this query returns are not read. It opens an updatable recordset (ADO static
        ' cursor 3, pessimistic lock 2) that AddNew uses to append the closing rows.
        rrcd4.Open("select * from partitadoppia where idtransazione =0", cn, 3, 2)

        ' From here on, any error jumps to the handler. A failure in the rrcd4.Open above is not
        ' caught by this label.
        On Error GoTo errore_aggiornamento_tabella

        Dim rs As New ADODB.Recordset
        With rs
            .Open(sql, cn, 3, 2)
            On Error GoTo errore_aggiornamento_tabella


            While Not .EOF
                'crediamo la seconda coppia

                Stringa = !idconto

                ' Groups whose Proventi is null get no rows. The jump to salta skips both inserts.
                If IsNt(!Proventi) Then
                    GoTo salta
                End If


                ' Both rows of this group are stamped with the NumReg value that holds after this
                ' call, which ties the pair together as one transaction.
                AggiornaProgressivoPrimaNotaserie(NumReg)
                rrcd4.AddNew()

                ' Both rows use the same fixed idprogetto. The project being reported is carried
                ' in idprogettorendiconto.
                rrcd4!idprogetto = 10000001

                rrcd4!idprogettorendiconto = RS!idprogettorendiconto


                C_SedeCompetenza = Sede_progetto(rrcd4!idprogettorendiconto)

                rrcd4!IdSedeCompetenza = C_SedeCompetenza
                rrcd4!IdSedeAmm = C_SedeCompetenza
                rrcd4!dataTransazione = DataChiusura.Text
                rrcd4!DataReport = DataChiusura.Text

                rrcd4!Description = "Proventi per il progetto"
                rrcd4!IdValuta = 1001
                rrcd4!idContatto = 0
                rrcd4!idsede = Id_SedeGlobale
                rrcd4!numerotransazione = NumReg
                ' The offsetting row puts the net on the opposite side. Proventi 500 becomes a 500
                ' deposit, and Proventi -200 becomes a 200 withdrawal. Either way, the account's
                ' sum for the period nets to zero. A Proventi of exactly 0 takes the Else branch
                ' and writes zero amounts.
                If (RS!proventi) > 0 Then
                    rrcd4!importodepositi = RS!proventi
                    rrcd4!importoprelievi = 0
                    rrcd4!eurodepositi = RS!proventi
                    rrcd4!europrelievi = 0
                Else
                    rrcd4!importodepositi = 0
                    rrcd4!importoprelievi = RS!proventi * -1
                    rrcd4!eurodepositi = 0
                    rrcd4!europrelievi = RS!proventi * -1

                End If

                rrcd4!idconto = RS!idconto




                ' IdGruppo is looked up from the income account itself. The counter row instead
                ' uses its own mapped account.
                rrcd4!IdGruppo = Conto_Collegato(RS!idconto)
                ' visto che i totali sono fatti con euro dobbiamo metterli in uno sgravio relativo

                On Error Resume Next
                rrcd4!DValuta = 0
                rrcd4!AValuta = 0
                ' The currency was just set to 1001, so this branch always runs here. It copies
                ' the euro amounts into the importo fields that the rendiconto amounts are
                ' computed from.
                If rrcd4!IdValuta = 1001 Then
                    rrcd4!importodepositi = rrcd4!eurodepositi
                    rrcd4!importoprelievi = rrcd4!europrelievi
                End If

                rrcd4!DValuta = rrcd4!importodepositi * 0
                rrcd4!AValuta = rrcd4!importoprelievi * 0


                On Error GoTo errore_aggiornamento_tabella

                With rrcd4
                    !Darerendiconto = !importodepositi * F_TassoRendiconto(StringaValuta(!IdValuta), !DataReport, !idprogettorendiconto)
                    !AvereRendiconto = !importoprelievi * F_TassoRendiconto(StringaValuta(!IdValuta), !DataReport, !idprogettorendiconto)

                    !IsoValuta = F_ValutaIso(F_ValutaReport(!idprogettorendiconto))
                    !TassoCambio = 1 / F_TassoRendiconto(StringaValuta(!IdValuta), !DataReport, !idprogettorendiconto)
                End With

                ' COMPONIAMO LA SECONDA PARTE DI TRANSAZINE 
                ' ed ora il giroconto 

                On Error GoTo errore_aggiornamento_tabella

                rrcd4.Update()

                rrcd4.AddNew()

                rrcd4!idprogetto = 10000001

                rrcd4!idprogettorendiconto = RS!idprogettorendiconto


                C_SedeCompetenza = Sede_progetto(rrcd4!idprogettorendiconto)

                rrcd4!IdSedeCompetenza = C_SedeCompetenza
                rrcd4!IdSedeAmm = C_SedeCompetenza
                rrcd4!dataTransazione = DataChiusura.Text
                rrcd4!DataReport = DataChiusura.Text
                rrcd4!Description = "Proventi per il progetto"
                rrcd4!IdValuta = 1001
                rrcd4!idContatto = 0
                rrcd4!idsede = Id_SedeGlobale
                rrcd4!numerotransazione = NumReg
                ' The counter row mirrors the first. For Proventi 500 it withdraws 500, and for
                ' Proventi -200 it deposits 200. Only the euro fields are set here; the importo
                ' fields get filled from them further down.
                If (RS!proventi) > 0 Then
                    'gia delle entrate 
                    rrcd4!importodepositi = 0
                    rrcd4!importoprelievi = 0
                    rrcd4!eurodepositi = 0
                    rrcd4!europrelievi = RS!proventi

                Else
                    rrcd4!importodepositi = 0
                    rrcd4!importoprelievi = 0
                    rrcd4!eurodepositi = RS!proventi * -1
                    rrcd4!europrelievi = 0

                End If
                ' Maps each income account to its Id_PatrApporto account. The ONG, ONG-valorizzati
                ' and vincolati private contribution accounts all go to Id_PatrApportoONG.
                Select Case RS!idconto
                    Case Id_ContoProventiCParte
                        rrcd4!idconto = Id_PatrApportoCParte
                    Case Id_ContoProventiOng ' nessun numero progetto
                        rrcd4!idconto = Id_PatrApportoONG
                    Case Id_ContoContributiPrivatiVincolati ' nessun numero progetto
                        rrcd4!idconto = Id_PatrApportoONG
                    Case Id_ContoProventiOngValorizzati ' nessun numero progetto
                        rrcd4!idconto = Id_PatrApportoONG
                    Case Id_ContoProventiTerzi
                        rrcd4!idconto = Id_PatrApportoTerzi
                    Case Id_ContoProventiDonor
                        rrcd4!idconto = Id_PatrApportoDonor
                End Select

                rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
                '  nel caso di seconda coppia ci sara solo un giroconto . ( addebability e addebited )

                ' visto che i totali sono fatti con euro dobbiamo metterli in uno sgravio relativo

                On Error Resume Next
                rrcd4!DValuta = 0
                rrcd4!AValuta = 0
                If rrcd4!IdValuta = 1001 Then
                    rrcd4!importodepositi = rrcd4!eurodepositi
                    rrcd4!importoprelievi = rrcd4!europrelievi
                End If

                rrcd4!DValuta = rrcd4!importodepositi * 0
                rrcd4!AValuta = rrcd4!importoprelievi * 0

                On Error GoTo errore_aggiornamento_tabella

                With rrcd4
                    !Darerendiconto = !importodepositi * F_TassoRendiconto(StringaValuta(!IdValuta), !DataReport, !idprogettorendiconto)
                    !AvereRendiconto = !importoprelievi * F_TassoRendiconto(StringaValuta(!IdValuta), !DataReport, !idprogettorendiconto)

                    !IsoValuta = F_ValutaIso(F_ValutaReport(!idprogettorendiconto))
                    !TassoCambio = 1 / F_TassoRendiconto(StringaValuta(!IdValuta), !DataReport, !idprogettorendiconto)
                End With

                On Error GoTo errore_aggiornamento_tabella

                ' Saves the counter row only after the offsetting row has been saved, so an error
                ' at this point leaves the first row already written.
                rrcd4.Update()

' Both normal completion and a skipped null group continue here before moving to the next group.
salta:

                On Error GoTo errore_aggiornamento_tabella
                .Update()
                .MoveNext()

            End While
            .Close()

        End With

        ' Close_rrcd is reached on the normal path after the source recordset has been closed. The
        ' error handler calls it too.
        Close_rrcd()


        Exit Sub
errore_aggiornamento_tabella:
        ' Any error shows its message, drops the row still being written and stops the closing,
        ' so no later group is processed.
        MsgBox(Err.Description)
        ' A nonzero EditMode means an AddNew is still pending. That pending row is cancelled so it
        ' is not saved.
        If rrcd4.EditMode <> 0 Then rrcd4.CancelUpdate()
        ' Closes rs only if it is still open (State nonzero), since the error may come before or
        ' after its Open.
        If rs.State <> 0 Then rs.Close()
        Close_rrcd()


    End Sub

End Class
