' Copies rows of the order header, order footer and double-entry ledger tables from the database
' named by ApriDbSede.Nome_Db into the database named by the caller, by building INSERT ... SELECT
' statements as text in the shared Ssql string. The two order exports build one statement over
' every source row and pass it to CreaEseguiSpExport. The ledger export first resolves the list of
' branch ids in scope from the ExportBranch/CondividiSedi, ExportCountry and ExportArea flags, and
' fills null Seleziona and Loco values. For each branch it then drops, recreates and runs a stored
' procedure named after NomePc that inserts only rows not yet present in the target. Errors use On
' Error handlers: most are shown in a message box and execution resumes at the next statement, so
' one failing step does not stop the export.
Imports System.Data.OleDb
Imports ADODB
Imports System.Data.SqlClient
Partial Module ExpTabelle1_14

    ''' <summary>
    ''' Builds one INSERT ... SELECT that copies every ordineIntestazione row from the
    ''' ApriDbSede.Nome_Db database into Nome_Database, both addressed by three-part names on the
    ''' same connection.
    ''' </summary>
    Public Sub Export_ordineIntestazione( _
 ByRef Nome_Database As String, _
 ByRef C_Sede As Double)
        ' Any runtime error jumps to Gest_Err, which shows Err.Description and resumes at the
        ' statement after the failing one, so a failure is reported but never propagated to the
        ' caller.
        On Error GoTo Gest_Err
        Err.Clear()
        ' Ssql is module-level and shared with the other exports, so it must be emptied before
        ' each statement is built.
        Ssql = ""

        ' Database names are wrapped in square brackets so names with spaces or other special
        ' characters still parse.
        Ssql = Ssql & vbCrLf & "INSERT INTO " & "[" & Nome_Database & "]" & ".[dbo].[ordineIntestazione] ("

        ' The insert column list is positional: it must name the same columns in the same order as
        ' the SELECT list below, or values land in the wrong columns or the count mismatch makes
        ' the statement fail.
        Ssql = Ssql & vbCrLf & "IdOrdine"
        Ssql = Ssql & vbCrLf & " ,IdFattura"
        Ssql = Ssql & vbCrLf & " ,IdContatto"
        Ssql = Ssql & vbCrLf & " ,NomeSocietà"
        Ssql = Ssql & vbCrLf & " ,Indirizzo"
        Ssql = Ssql & vbCrLf & " ,Città"
        Ssql = Ssql & vbCrLf & " ,StatoOProvincia"
        Ssql = Ssql & vbCrLf & " ,CAP"
        Ssql = Ssql & vbCrLf & " ,IdStato"
        Ssql = Ssql & vbCrLf & " ,NomeSocietàSpedizione"
        Ssql = Ssql & vbCrLf & " ,IndirizzoSpedizione"
        Ssql = Ssql & vbCrLf & " ,CittàSpedizione"
        Ssql = Ssql & vbCrLf & " ,StatoOProvinciaSpedizione"
        Ssql = Ssql & vbCrLf & " ,CAPSpedizione"
        Ssql = Ssql & vbCrLf & " ,IdStatoSpedizione"
        Ssql = Ssql & vbCrLf & " ,NomeSocietàAmministrazione"
        Ssql = Ssql & vbCrLf & " ,IndirizzoAmministrazione"
        Ssql = Ssql & vbCrLf & " ,CittàAmministrazione"
        Ssql = Ssql & vbCrLf & " ,StatoOProvinciaAmministrazione"
        Ssql = Ssql & vbCrLf & " ,CAPAmministrazione"
        Ssql = Ssql & vbCrLf & " ,IdStatoAmministrazione"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,DataOrdine"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
        Ssql = Ssql & vbCrLf & " ,IDPagamento"
        Ssql = Ssql & vbCrLf & " ,TraIva"
        Ssql = Ssql & vbCrLf & " ,TassoCambio"
        Ssql = Ssql & vbCrLf & " ,IdAcquisizione"
        Ssql = Ssql & vbCrLf & " ,ScontoCliente"

        Ssql = Ssql & vbCrLf & " )"

        ' Source columns map to the insert columns by position, not by name; add or remove a
        ' column in both lists together.
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdOrdine"
        Ssql = Ssql & vbCrLf & " ,IdFattura"
        Ssql = Ssql & vbCrLf & " ,IdContatto"
        Ssql = Ssql & vbCrLf & " ,NomeSocietà"
        Ssql = Ssql & vbCrLf & " ,Indirizzo"
        Ssql = Ssql & vbCrLf & " ,Città"
        Ssql = Ssql & vbCrLf & " ,StatoOProvincia"
        Ssql = Ssql & vbCrLf & " ,CAP"
        Ssql = Ssql & vbCrLf & " ,IdStato"
        Ssql = Ssql & vbCrLf & " ,NomeSocietàSpedizione"
        Ssql = Ssql & vbCrLf & " ,IndirizzoSpedizione"
        Ssql = Ssql & vbCrLf & " ,CittàSpedizione"
        Ssql = Ssql & vbCrLf & " ,StatoOProvinciaSpedizione"
        Ssql = Ssql & vbCrLf & " ,CAPSpedizione"
        Ssql = Ssql & vbCrLf & " ,IdStatoSpedizione"
        Ssql = Ssql & vbCrLf & " ,NomeSocietàAmministrazione"
        Ssql = Ssql & vbCrLf & " ,IndirizzoAmministrazione"
        Ssql = Ssql & vbCrLf & " ,CittàAmministrazione"
        Ssql = Ssql & vbCrLf & " ,StatoOProvinciaAmministrazione"
        Ssql = Ssql & vbCrLf & " ,CAPAmministrazione"
        Ssql = Ssql & vbCrLf & " ,IdStatoAmministrazione"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,DataOrdine"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
        Ssql = Ssql & vbCrLf & " ,IDPagamento"
        Ssql = Ssql & vbCrLf & " ,TraIva"
        Ssql = Ssql & vbCrLf & " ,TassoCambio"
        Ssql = Ssql & vbCrLf & " ,IdAcquisizione"
        Ssql = Ssql & vbCrLf & " ,ScontoCliente"

        Ssql = Ssql & vbCrLf & " from " & "[" & ApriDbSede.Nome_Db & "]" & ".[dbo].[ordineIntestazione]"
        ' where 1 = 1 is always true, so further conditions can be appended with a leading AND
        ' without checking whether one came before.
        Ssql = Ssql & vbCrLf & " where 1 = 1 "
        ' Whichever of ExportField, ExportBranch or ExportArea is set, each branch appends only an
        ' empty line, so the statement copies every row of the source table regardless of scope.
        If ExportField = True Then
            Ssql = Ssql & vbCrLf & "" & ""
        Else
            If ExportBranch = True Then
                Ssql = Ssql & vbCrLf & "" & ""
            Else
                If ExportArea = True Then
                    Ssql = Ssql & vbCrLf & "" & ""
                Else
                    Ssql = Ssql & vbCrLf & "" & ""
                End If
            End If
        End If

        ' The finished text is handed to CreaEseguiSpExport rather than executed here; if that
        ' call fails, Resume Next lands on Exit Sub.
        CreaEseguiSpExport(Ssql)


        Exit Sub
' Reached only through On Error; Resume Next returns to the line after the failing one, so a
' failure while building the string lets the rest of the string still be built and passed on.
Gest_Err:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same pattern as Export_ordineIntestazione for OrdinePiede: one INSERT ... SELECT of ten
    ''' columns, copying every source row, handed to CreaEseguiSpExport.
    ''' </summary>
    Public Sub Export_OrdinePiede(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo Gest_Err
        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO " & "[" & Nome_Database & "]" & ".[dbo].[OrdinePiede] ("


        ' Ten columns, mirrored one for one by the SELECT list below; keep both lists in the same
        ' order.
        Ssql = Ssql & vbCrLf & "IdOrdine"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,descrizione"
        Ssql = Ssql & vbCrLf & " ,Prezzo"
        Ssql = Ssql & vbCrLf & " ,ImportoValuta"
        Ssql = Ssql & vbCrLf & " ,ImportoEuro"
        Ssql = Ssql & vbCrLf & " ,AliquotaIva"
        Ssql = Ssql & vbCrLf & " ,TraIva"
        Ssql = Ssql & vbCrLf & " ,TassoCambio"
        Ssql = Ssql & vbCrLf & " ,idGruppo"
        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdOrdine"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,descrizione"
        Ssql = Ssql & vbCrLf & " ,Prezzo"
        Ssql = Ssql & vbCrLf & " ,ImportoValuta"
        Ssql = Ssql & vbCrLf & " ,ImportoEuro"
        Ssql = Ssql & vbCrLf & " ,AliquotaIva"
        Ssql = Ssql & vbCrLf & " ,TraIva"
        Ssql = Ssql & vbCrLf & " ,TassoCambio"
        Ssql = Ssql & vbCrLf & " ,idGruppo"

        Ssql = Ssql & vbCrLf & " from " & "[" & ApriDbSede.Nome_Db & "]" & ".[dbo].[OrdinePiede]"
        Ssql = Ssql & vbCrLf & " where 1 = 1 "
        ' As in the header export, each branch adds only an empty line, so no row filter is
        ' applied.
        If ExportField = True Then
            Ssql = Ssql & vbCrLf & "" & ""
        Else
            If ExportBranch = True Then
                Ssql = Ssql & vbCrLf & "" & ""
            Else
                If ExportArea = True Then
                    Ssql = Ssql & vbCrLf & "" & ""
                Else
                    Ssql = Ssql & vbCrLf & "" & ""
                End If
            End If
        End If
        CreaEseguiSpExport(Ssql)

        Exit Sub
Gest_Err:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies ledger rows branch by branch: resolves the branch ids in scope into ListaSedi, then
    ''' for each id recreates and runs a stored procedure that inserts that branch's rows into
    ''' Nome_Database, skipping rows already there.
    ''' </summary>
    Public Sub Export_partitadoppia(ByRef Nome_Database As String, ByRef C_Sede As Double)

        ' In VB.NET the As Double clause applies to both names, so ListaSedi is a Double array and
        ' i holds the branch id of the current loop pass.
        Dim ListaSedi(), i As Double


        Err.Clear()

        Ssql = ""

        ' NumInd is the module-level upper index of ListaSedi; the loop below runs PS from 0 to
        ' NumInd, so it must equal the last filled slot.
        NumInd = 0

        ' Until the area branch or the insert step switches handlers, errors are ignored silently,
        ' including a failing delete or recordset open.
        On Error Resume Next

        ' The table name is unqualified, so the delete acts on whatever database cn is connected
        ' to; rows with no transaction date are removed before anything is copied.
        sql = "Delete from Partitadoppia where datatransazione is NULL"
        cn.Execute(sql)
        ' Slot 0 always exists, so at least one branch id is exported even when a lookup query
        ' returns nothing.
        ReDim ListaSedi(0)
        ' Shared branches: the self-join on IdAreaGeo returns every IdSede that has a state in the
        ' same geographic area as C_Sede, C_Sede included, and GROUP BY removes duplicate ids.
        If ExportBranch = True And CondividiSedi = True Then
            If CondividiSedi = True Then
                sql = "SELECT     E.IdSede AS IdSedeR"
                sql = sql & vbCrLf & " FROM "
                sql = sql & vbCrLf & " ElencoStatiSede "
                sql = sql & vbCrLf & " INNER JOIN"
                sql = sql & vbCrLf & " ElencoStatiSede AS E ON ElencoStatiSede.IdAreaGeo = E.IdAreaGeo"
                sql = sql & vbCrLf & " Where (ElencoStatiSede.idsede = " & C_Sede & ")"
                sql = sql & vbCrLf & " GROUP BY "
                sql = sql & vbCrLf & " E.IdSede"
            End If

            ' Opened with a keyset cursor and pessimistic locking, though the rows are only read
            ' here.
            rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            NumInd = 0
            ' The first row goes to slot 0, or C_Sede when the query is empty; for example rows 4,
            ' 7, 9 give ListaSedi = {4, 7, 9} and NumInd = 2, while no rows give {C_Sede} and
            ' NumInd = 0.
            If rrcd0.EOF = False Then
                ListaSedi(0) = rrcd0.Fields("IdSedeR").Value
            Else
                ListaSedi(0) = C_Sede
            End If
            If rrcd0.EOF = False Then
                rrcd0.MoveNext()
            End If
            ' Each further row grows the array by one with ReDim Preserve, keeping NumInd equal to
            ' the highest index.
            Do While rrcd0.EOF = False
                NumInd = NumInd + 1
                ReDim Preserve ListaSedi(NumInd)
                ListaSedi(NumInd) = rrcd0.Fields("IdSedeR").Value
                rrcd0.MoveNext()
            Loop
            ' An ADODB recordset must be closed before it can be opened again with another query.
            rrcd0.Close()
        Else
            ' Country scope: every branch listed in ElencoSedi under the state Id_Stato; this path
            ' is also taken when ExportBranch is set but CondividiSedi is not.
            If ExportCountry = True Then
                sql = "SELECT     IdSede AS IdSedeR"
                sql = sql & vbCrLf & " FROM "
                sql = sql & vbCrLf & " ElencoSedi "
                sql = sql & vbCrLf & " Where (IdStato = " & Id_Stato & ")"
                sql = sql & vbCrLf & " GROUP BY "
                sql = sql & vbCrLf & " IdSede"

                rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                NumInd = 0
                ' Same fill rule as above: an empty result falls back to C_Sede alone.
                If rrcd0.EOF = False Then
                    ListaSedi(0) = rrcd0.Fields("IdSedeR").Value
                Else
                    ListaSedi(0) = C_Sede
                End If
                If rrcd0.EOF = False Then
                    rrcd0.MoveNext()
                End If
                Do While rrcd0.EOF = False
                    NumInd = NumInd + 1
                    ReDim Preserve ListaSedi(NumInd)
                    ListaSedi(NumInd) = rrcd0.Fields("IdSedeR").Value
                    rrcd0.MoveNext()
                Loop
                rrcd0.Close()
            Else
                If ExportArea = True Then
                    ' From here an error jumps to Gest_Err, which shows the message and resumes at
                    ' the next statement instead of failing silently.
                    On Error GoTo Gest_Err

                    ' Area scope: every branch with a state row whose idareageo equals Id_Area.
                    sql = "SELECT     E.IdSede AS IdSedeR"
                    sql = sql & vbCrLf & " FROM "
                    sql = sql & vbCrLf & " ElencoStatiSede E"
                    sql = sql & vbCrLf & " Where (idareageo = " & Id_Area & ")"
                    sql = sql & vbCrLf & " GROUP BY "
                    sql = sql & vbCrLf & " E.IdSede"

                    ' Uses rrcd3 rather than rrcd0, but fills ListaSedi by the same rule.
                    rrcd3.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    NumInd = 0
                    If rrcd3.EOF = False Then
                        ListaSedi(0) = rrcd3.Fields("IdSedeR").Value
                    Else
                        ListaSedi(0) = C_Sede
                    End If
                    If rrcd3.EOF = False Then
                        rrcd3.MoveNext()
                    End If
                    Do While rrcd3.EOF = False
                        NumInd = NumInd + 1
                        ReDim Preserve ListaSedi(NumInd)
                        ListaSedi(NumInd) = rrcd3.Fields("IdSedeR").Value
                        rrcd3.MoveNext()
                    Loop
                    rrcd3.Close()
                Else
                    ' No scope flag set: only C_Sede is exported.
                    ListaSedi(0) = C_Sede
                    NumInd = 0
                End If
            End If
        End If
        ' Null Seleziona becomes 0; null Loco becomes 0 for rows of branch 1 and 1 for rows with a
        ' higher idsede, so copied rows carry a value in these columns.
        Ssql = " Update partitadoppia  Set Seleziona =0  WHERE Seleziona IS NULL"
        cn.Execute(Ssql)
        Ssql = " Update partitadoppia  Set Loco = 0 where Loco is null and idsede=1"
        cn.Execute(Ssql)
        Ssql = " Update partitadoppia  Set Loco = 1 where Loco is null and idsede>1"
        cn.Execute(Ssql)

        ' One pass per branch id; a failure on one id is handled in Errori_Insert, then the loop
        ' continues with the next id.
        For PS = 0 To NumInd
            i = ListaSedi(PS)
            ' Reset to Resume Next on each pass, since the Errori_Insert handler from the previous
            ' pass is otherwise still in force.
            On Error Resume Next
            ' The procedure name carries NomePc, so each value gets its own procedure; dropping it
            ' first lets CREATE succeed on every pass, and the error raised when it does not yet
            ' exist is ignored.
            sql = vbCrLf & "" & " DROP PROCEDURE [Sp_ExpTabella" & NomePc & "]" & vbCrLf & ""
            cn.Execute(sql)
            ' The INSERT ... SELECT is wrapped in a procedure body that one execute creates and a
            ' second execute runs.
            Ssql = "CREATE PROCEDURE " & "[" & "Sp_ExpTabella" & NomePc & "]" & vbCrLf & ""
            Ssql = Ssql & vbCrLf & "AS " & vbCrLf
            Ssql = Ssql & vbCrLf & "BEGIN " & vbCrLf

            ' Insert list and SELECT list below must keep the same order and length, including the
            ' trailing NrRes, Quantita, Prezzo and P-suffixed columns.
            Ssql = Ssql & vbCrLf & "INSERT INTO " & "[" & Nome_Database & "]" & ".[dbo].[partitadoppia] ("
            Ssql = Ssql & vbCrLf & "NumeroTransazioneTemp"
            Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
            Ssql = Ssql & vbCrLf & " ,DataTransazione"
            Ssql = Ssql & vbCrLf & " ,IDConto"
            Ssql = Ssql & vbCrLf & " ,IDContatto"
            Ssql = Ssql & vbCrLf & " ,IdValuta"
            Ssql = Ssql & vbCrLf & " ,ImportoDepositi"
            Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
            Ssql = Ssql & vbCrLf & " ,Description"
            Ssql = Ssql & vbCrLf & " ,Ref_Nr"
            Ssql = Ssql & vbCrLf & " ,EuroDepositi"
            Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
            Ssql = Ssql & vbCrLf & " ,IdProgetto"
            Ssql = Ssql & vbCrLf & " ,DataReport"
            Ssql = Ssql & vbCrLf & " ,Spunta"
            Ssql = Ssql & vbCrLf & " ,Correzione"
            Ssql = Ssql & vbCrLf & " ,Definito"
            Ssql = Ssql & vbCrLf & " ,IdSede"
            Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
            Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
            Ssql = Ssql & vbCrLf & " ,idSedeLocale"
            Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
            Ssql = Ssql & vbCrLf & " ,idgruppo"
            Ssql = Ssql & vbCrLf & " ,SezIva"
            Ssql = Ssql & vbCrLf & " ,TipoIva"
            Ssql = Ssql & vbCrLf & " ,NumeroFattura"
            Ssql = Ssql & vbCrLf & " ,NumeroFatturaAcquisto"
            Ssql = Ssql & vbCrLf & " ,DataFattura"
            Ssql = Ssql & vbCrLf & " ,TraIva"
            Ssql = Ssql & vbCrLf & " ,Aliquota"
            Ssql = Ssql & vbCrLf & " ,QuotaDeduzione"
            Ssql = Ssql & vbCrLf & " ,IdSedeCompetenza"
            Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
            Ssql = Ssql & vbCrLf & " ,IdPrevidenza"
            Ssql = Ssql & vbCrLf & " ,IdImpegnoDettaglio"
            Ssql = Ssql & vbCrLf & " ,Seleziona"
            Ssql = Ssql & vbCrLf & " ,Badge"

            Ssql = Ssql & vbCrLf & " ,DareRendiconto"
            Ssql = Ssql & vbCrLf & " ,AvereRendiconto"
            Ssql = Ssql & vbCrLf & " ,Dividi"
            Ssql = Ssql & vbCrLf & " ,EuroDepositiInforEuro"
            Ssql = Ssql & vbCrLf & " ,EuroPrelieviInforEuro"
            Ssql = Ssql & vbCrLf & " ,EuroDepositiUic"
            Ssql = Ssql & vbCrLf & " ,EuroPrelieviUic"
            Ssql = Ssql & vbCrLf & " ,EuroCont"
            Ssql = Ssql & vbCrLf & " ,eurobilancio"
            Ssql = Ssql & vbCrLf & " ,EuroReport"

            Ssql = Ssql & vbCrLf & " ,DiffCambioInforEuro"
            Ssql = Ssql & vbCrLf & " ,DiffCambioUic"
            Ssql = Ssql & vbCrLf & " ,IsoValuta"
            Ssql = Ssql & vbCrLf & " ,DValuta"
            Ssql = Ssql & vbCrLf & " ,AValuta"
            Ssql = Ssql & vbCrLf & " ,DareBLoco"
            Ssql = Ssql & vbCrLf & " ,AvereBLoco"
            Ssql = Ssql & vbCrLf & " ,TassoCambio"
            Ssql = Ssql & vbCrLf & " ,idPagamento"
            Ssql = Ssql & vbCrLf & " ,Loco"
            Ssql = Ssql & vbCrLf & " ,ReportLocked"


            Ssql = Ssql & vbCrLf & " , NrRes "

            'Cosi da non perdere le Risorse Spesate duplicate
            Ssql = Ssql & vbCrLf & ", Quantita "
            Ssql = Ssql & vbCrLf & ", Prezzo  "

            Ssql = Ssql & vbCrLf & " , NrPr "
            Ssql = Ssql & vbCrLf & " , IDMacroP  "
            Ssql = Ssql & vbCrLf & " , IDModuloP "
            Ssql = Ssql & vbCrLf & " , IDAreaBilP   "
            Ssql = Ssql & vbCrLf & " , IDQuadroP  "
            Ssql = Ssql & vbCrLf & " , IdBilETSP"
            Ssql = Ssql & vbCrLf & " , IdEconP  "
            Ssql = Ssql & vbCrLf & " , IDGruppiP  "

            Ssql = Ssql & vbCrLf & " )"

            Ssql = Ssql & vbCrLf & " Select "
            Ssql = Ssql & vbCrLf & "NumeroTransazioneTemp"
            Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
            Ssql = Ssql & vbCrLf & " ,DataTransazione"
            Ssql = Ssql & vbCrLf & " ,IDConto"
            Ssql = Ssql & vbCrLf & " ,IDContatto"
            Ssql = Ssql & vbCrLf & " ,IdValuta"
            Ssql = Ssql & vbCrLf & " ,ImportoDepositi"
            Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
            Ssql = Ssql & vbCrLf & " ,Description"
            Ssql = Ssql & vbCrLf & " ,Ref_Nr"
            Ssql = Ssql & vbCrLf & " ,EuroDepositi"
            Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
            Ssql = Ssql & vbCrLf & " ,IdProgetto"
            Ssql = Ssql & vbCrLf & " ,DataReport"
            Ssql = Ssql & vbCrLf & " ,Spunta"
            Ssql = Ssql & vbCrLf & " ,Correzione"
            Ssql = Ssql & vbCrLf & " ,Definito"
            Ssql = Ssql & vbCrLf & " ,IdSede"
            Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
            Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
            Ssql = Ssql & vbCrLf & " ,idSedeLocale"
            Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
            Ssql = Ssql & vbCrLf & " ,idgruppo"
            Ssql = Ssql & vbCrLf & " ,SezIva"
            Ssql = Ssql & vbCrLf & " ,TipoIva"
            Ssql = Ssql & vbCrLf & " ,NumeroFattura"
            Ssql = Ssql & vbCrLf & " ,NumeroFatturaAcquisto"
            Ssql = Ssql & vbCrLf & " ,DataFattura"
            Ssql = Ssql & vbCrLf & " ,TraIva"
            Ssql = Ssql & vbCrLf & " ,Aliquota"
            Ssql = Ssql & vbCrLf & " ,QuotaDeduzione"
            Ssql = Ssql & vbCrLf & " ,IdSedeCompetenza"
            Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
            Ssql = Ssql & vbCrLf & " ,IdPrevidenza"
            Ssql = Ssql & vbCrLf & " ,IdImpegnoDettaglio"
            Ssql = Ssql & vbCrLf & " ,Seleziona"
            Ssql = Ssql & vbCrLf & " ,Badge"

            Ssql = Ssql & vbCrLf & " ,DareRendiconto"
            Ssql = Ssql & vbCrLf & " ,AvereRendiconto"
            Ssql = Ssql & vbCrLf & " ,Dividi"
            Ssql = Ssql & vbCrLf & " ,EuroDepositiInforEuro"
            Ssql = Ssql & vbCrLf & " ,EuroPrelieviInforEuro"
            Ssql = Ssql & vbCrLf & " ,EuroDepositiUic"
            Ssql = Ssql & vbCrLf & " ,EuroPrelieviUic"
            Ssql = Ssql & vbCrLf & " ,EuroCont"
            Ssql = Ssql & vbCrLf & " ,eurobilancio"
            Ssql = Ssql & vbCrLf & " ,EuroReport"

            Ssql = Ssql & vbCrLf & " ,DiffCambioInforEuro"
            Ssql = Ssql & vbCrLf & " ,DiffCambioUic"
            Ssql = Ssql & vbCrLf & " ,IsoValuta"
            Ssql = Ssql & vbCrLf & " ,DValuta"
            Ssql = Ssql & vbCrLf & " ,AValuta"
            Ssql = Ssql & vbCrLf & " ,DareBLoco"
            Ssql = Ssql & vbCrLf & " ,AvereBLoco"
            Ssql = Ssql & vbCrLf & " ,TassoCambio"
            Ssql = Ssql & vbCrLf & " ,idPagamento"
            Ssql = Ssql & vbCrLf & " ,Loco"
            Ssql = Ssql & vbCrLf & " ,ReportLocked"
            Ssql = Ssql & vbCrLf & " , NrRes"
            'Cosi da non perdere le Risorse Spesate duplicate
            Ssql = Ssql & vbCrLf & ", Quantita "
            Ssql = Ssql & vbCrLf & ", Prezzo "
            Ssql = Ssql & vbCrLf & " , NrPr "
            Ssql = Ssql & vbCrLf & " , IDMacroP  "
            Ssql = Ssql & vbCrLf & " , IDModuloP "
            Ssql = Ssql & vbCrLf & " , IDAreaBilP   "
            Ssql = Ssql & vbCrLf & " , IDQuadroP  "
            Ssql = Ssql & vbCrLf & " , IdBilETSP"
            Ssql = Ssql & vbCrLf & " , IdEconP  "
            Ssql = Ssql & vbCrLf & " , IDGruppiP  "

            ' Row filter for branch i: with ExportField it matches rows where i is the
            ' administering, local or owning branch; otherwise IdSedecompetenza is matched as
            ' well.
            Ssql = Ssql & vbCrLf & " from " & "[" & ApriDbSede.Nome_Db & "]" & ".[dbo].[partitadoppia]"
            Ssql = Ssql & vbCrLf & " where ("
            If ExportField = True Then
                Ssql = Ssql & vbCrLf & "" & ""
                Ssql = Ssql & vbCrLf & " (IdSedeAmm = " & i
                Ssql = Ssql & vbCrLf & ") Or ("
                Ssql = Ssql & vbCrLf & "IdSedeLocale = " & i
                Ssql = Ssql & vbCrLf & ") Or ("
                Ssql = Ssql & vbCrLf & "IdSede = " & i
                Ssql = Ssql & vbCrLf & ")"
            Else
                Ssql = Ssql & vbCrLf & "(IdSedeAmm = " & i
                Ssql = Ssql & vbCrLf & ") Or ("
                Ssql = Ssql & vbCrLf & "IdSedecompetenza = " & i
                Ssql = Ssql & vbCrLf & ") Or ("
                Ssql = Ssql & vbCrLf & "IdSedeLocale = " & i
                Ssql = Ssql & vbCrLf & ") Or ("
                Ssql = Ssql & vbCrLf & "IdSede = " & i
                Ssql = Ssql & vbCrLf & ")"
            End If

            ' Only rows whose idprogettorendiconto refers to an existing project in the source
            ' progetti table are copied.
            Ssql = Ssql & vbCrLf & ") And  (exists "
            Ssql = Ssql & vbCrLf & " (Select id "
            Ssql = Ssql & vbCrLf & " from " & "[" & ApriDbSede.Nome_Db & "]" & ".[dbo].progetti P"
            Ssql = Ssql & vbCrLf & " where  "
            Ssql = Ssql & vbCrLf & "  P.id=partitadoppia.idprogettorendiconto))"
            ' With I_NonExportBuste set, rows whose NumeroTransazione and branch appear in
            ' BUSTETesta or BUSTETestaPagamento are left out.
            If I_NonExportBuste = True Then
                Ssql = Ssql & vbCrLf & " AND NOT EXISTS"
                Ssql = Ssql & vbCrLf & "   (SELECT     pp.NumeroTransazione"
                Ssql = Ssql & vbCrLf & "       FROM  " & "[" & ApriDbSede.Nome_Db & "]" & ".[dbo].[BUSTETesta] AS pp "
                Ssql = Ssql & vbCrLf & "       WHERE      "
                Ssql = Ssql & vbCrLf & "       (pp.NumeroTransazione = " & "[" & ApriDbSede.Nome_Db & "]" & ".[dbo].[partitadoppia].NumeroTransazione) "
                Ssql = Ssql & vbCrLf & "       AND (pp.IdSedeLocale = " & "[" & ApriDbSede.Nome_Db & "]" & ".[dbo].[partitadoppia].IdSede) "
                Ssql = Ssql & vbCrLf & " )"
                Ssql = Ssql & vbCrLf & " AND NOT EXISTS"
                Ssql = Ssql & vbCrLf & "   (SELECT     pp.NumeroTransazione"
                Ssql = Ssql & vbCrLf & "       FROM  " & "[" & ApriDbSede.Nome_Db & "]" & ".[dbo].[BUSTETestaPagamento] AS pp "
                Ssql = Ssql & vbCrLf & "       WHERE      "
                Ssql = Ssql & vbCrLf & "       (pp.NumeroTransazione = " & "[" & ApriDbSede.Nome_Db & "]" & ".[dbo].[partitadoppia].NumeroTransazione) "
                Ssql = Ssql & vbCrLf & "       AND (pp.IdSedeLocale = " & "[" & ApriDbSede.Nome_Db & "]" & ".[dbo].[partitadoppia].IdSede) "
                Ssql = Ssql & vbCrLf & " )"
            End If
            ' When F_BilancioNo is true for C_Sede, only transactions dated after F_DataBilancio
            ' are copied; the date enters the text through StringaData.
            If F_BilancioNo(C_Sede) = True Then
                Ssql = Ssql & vbCrLf & " and (" & "[" & ApriDbSede.Nome_Db & "]" & ".[dbo].[partitadoppia].datatransazione >  " & StringaData(F_DataBilancio) & ")"
            End If
            ' Skips rows whose NumeroTransazione and idsede already exist in the target, so a row
            ' matched for several ids is inserted once: with ListaSedi = {4, 7}, a row with
            ' IdSedeAmm = 4 and IdSede = 7 is copied on the first pass and found already present
            ' on the second.
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " NOT Exists ( select NumeroTransazione "
            Ssql = Ssql & vbCrLf & " from " & "[" & Nome_Database & "]" & ".[dbo].[partitadoppia]"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " NumeroTransazione = " & "[" & ApriDbSede.Nome_Db & "]" & ".[dbo].[partitadoppia].NumeroTransazione"
            Ssql = Ssql & vbCrLf & " and idsede = " & "[" & ApriDbSede.Nome_Db & "]" & ".[dbo].[partitadoppia].idsede"
            Ssql = Ssql & vbCrLf & ")"

            ' From here a failure creating or running the procedure goes to Errori_Insert instead
            ' of being ignored.
            On Error GoTo Errori_Insert
            Ssql = Ssql & vbCrLf & "End " & vbCrLf

            cn.Execute(Ssql)
            cn.Execute("[Sp_ExpTabella" & NomePc & "]")
            ' The progress label shows the city of branch i, looked up through CaricaValore.
            Creadblocale.lblStep3.Text = "Esporta Tabelle ........." & vbCrLf & "Partita Doppia " & CaricaValore("elencosedi", "città", "idsede", i)
            Creadblocale.Refresh()


            Creadblocale.ProgressBar1.Visible = True


            ' On success the recovery block is skipped.
            GoTo Prosegui
' Recovery for branch i: SalvaInTxtComando receives the failed statement,
' Export_partitadoppiaMancante is called with Nome_Database and i, and Resume Prosegui clears the
' error and moves to the next pass.
Errori_Insert:
            SalvaInTxtComando(Ssql)
            Export_partitadoppiaMancante(Nome_Database, i)
            Resume Prosegui
Prosegui:
        Next
        ' Close_rrcd is called once, after every branch has been processed.
        Close_rrcd()
        Exit Sub
' Reached from errors in the area lookup; Resume Next continues with the following statement so
' the export goes on.
Gest_Err:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
