' Adds zero-valued rows to the ProgettiTransfers table. Each row stands for one project, account,
' transaction year and sending site found in partitadoppia for a set of accounts, and is added
' only when that combination is not yet in the table. CaricaPrevTransfers runs five blocks in a
' fixed order. Each block gets an account id from a module function, skips itself when IsNt
' reports true for that id, builds an INSERT…SELECT in the shared sql variable and runs it on cn.
' Later blocks see the rows that earlier blocks inserted through their NOT EXISTS test. S_Unione
' and Stringa_Unione, also module state, extend the optional project filter. Runtime errors do not
' stop the sequence: the first one is kept and thrown again after the last block.
Partial Module UpdatePrevisionali
    ''' <summary>
    ''' C_Progetto limits every block to one project when IsNt reports false for it. It is passed
    ''' ByRef but only read here. The sub returns nothing. Its only effect is the rows it adds, and
    ''' each call adds only groups whose account, year, project and site key is not already in
    ''' ProgettiTransfers.
    ''' </summary>
    Sub CaricaPrevTransfers(ByRef C_Progetto As Double)

        ' Holds the first exception raised anywhere in the sub. The handler fills it only while it
        ' is still Nothing, so later errors are dropped and only the first one reaches the caller.
        Dim ErrPrimo As Exception = Nothing
        ' From here on, any runtime error jumps to errore. This covers the account functions, IsNt
        ' and cn.Execute. The handler records the error and resumes at the following statement.
        On Error GoTo errore
        'Transfers tra ONG Progetti
        If IsNt(F_ContoTransfers) = False Then
            ' Each block declares its own MC_1, which starts at zero. If the call below fails, the
            ' handler resumes with MC_1 still 0, and the query then filters on idconto = 0.
            Dim MC_1 As Double

            ' F_ContoTransfers is called a second time here, after the call in the If test, so the
            ' id used in the SQL is the one this second call returns.
            MC_1 = F_ContoTransfers()


            ' Assigning instead of appending resets the shared sql string, so no text from an
            ' earlier block or call leaks into this statement. The insert names 36 target columns:
            ' seven key and lookup columns, then 29 amount columns.
            sql = "INSERT INTO ProgettiTransfers ("
            sql = sql & vbCrLf & " IdProgetto"
            sql = sql & vbCrLf & "            ,IdConto"
            sql = sql & vbCrLf & "            ,Descrizione"
            sql = sql & vbCrLf & "            ,Anno"
            sql = sql & vbCrLf & "            ,idValuta"
            sql = sql & vbCrLf & "            ,Tasso"
            sql = sql & vbCrLf & "            ,IdSedeInvio"
            sql = sql & vbCrLf & "            ,Importo"
            ' Precedente, Mese1 to Mese12, Successivo, Spese1 to Spese12, SpeseP and SpeseD are
            ' the 28 columns that the 28 literal zeros after Importo fill, in this order. Adding
            ' or removing a column here needs a matching change in the SELECT list.
            sql = sql & vbCrLf & "            ,Precedente"
            sql = sql & vbCrLf & "            ,Mese1"
            sql = sql & vbCrLf & "            ,Mese2"
            sql = sql & vbCrLf & "            ,Mese3"
            sql = sql & vbCrLf & "            ,Mese4"
            sql = sql & vbCrLf & "            ,Mese5"
            sql = sql & vbCrLf & "            ,Mese6"
            sql = sql & vbCrLf & "            ,Mese7"
            sql = sql & vbCrLf & "            ,Mese8"
            sql = sql & vbCrLf & "            ,Mese9"
            sql = sql & vbCrLf & "            ,Mese10"
            sql = sql & vbCrLf & "            ,Mese11"
            sql = sql & vbCrLf & "            ,Mese12"
            sql = sql & vbCrLf & "            ,Successivo"
            sql = sql & vbCrLf & "            ,Spese1"
            sql = sql & vbCrLf & "            ,Spese2"
            sql = sql & vbCrLf & "            ,Spese3"
            sql = sql & vbCrLf & "            ,Spese4"
            sql = sql & vbCrLf & "            ,Spese5"
            sql = sql & vbCrLf & "            ,Spese6"
            sql = sql & vbCrLf & "            ,Spese7"
            sql = sql & vbCrLf & "            ,Spese8"
            sql = sql & vbCrLf & "            ,Spese9"
            sql = sql & vbCrLf & "            ,Spese10"
            sql = sql & vbCrLf & "            ,Spese11"
            sql = sql & vbCrLf & "            ,Spese12"
            sql = sql & vbCrLf & "            ,SpeseP"
            sql = sql & vbCrLf & "            ,SpeseD"
            sql = sql & vbCrLf & " )"
            ' The SELECT fills columns by position, not by name. The first seven expressions map
            ' to IdProgetto through IdSedeInvio, so reordering either list moves data into the
            ' wrong columns without any error.
            sql = sql & vbCrLf & " SELECT "
            sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto"
            sql = sql & vbCrLf & " ,partitadoppia.IDConto "
            ' Descrizione is the account name, a space and the project's short title. For example,
            ' an account named Transfers on a project titled Well gives 'Transfers Well'.
            sql = sql & vbCrLf & " ,Conti.Nomeconto + ' '+progetti.TitoloBreve AS Descr"
            ' Only the year of the transaction is kept, so all postings in one calendar year
            ' collapse into one row. Two postings in one year and one in the next give two rows
            ' for the same project, account and site.
            sql = sql & vbCrLf & " , YEAR(partitadoppia.DataTransazione) AS Anno "
            sql = sql & vbCrLf & " , progetti.IdValutaReport"
            ' The rate comes from the project's progettitermine row and is copied into Tasso
            ' unchanged. The currency on the line above comes from the project itself.
            sql = sql & vbCrLf & " , progettitermine.TassoBudget"
            ' The posting's IdSedeAmm becomes IdSedeInvio, the fourth part of the key that the NOT
            ' EXISTS test checks.
            sql = sql & vbCrLf & " , partitadoppia.IdSedeAmm"
            ' Every amount starts at zero. This statement only creates the rows and carries no
            ' value from partitadoppia into any amount column.
            sql = sql & vbCrLf & " , 0 AS Importo "
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            ' The inner joins drop any posting whose account is missing from Conti, or whose
            ' project is missing from progetti or progettitermine. Such a posting yields no row at
            ' all.
            sql = sql & vbCrLf & " FROM partitadoppia  INNER JOIN"
            sql = sql & vbCrLf & "                Conti ON conti.IDConto = partitadoppia.IDConto"
            sql = sql & vbCrLf & "                INNER JOIN progetti ON partitadoppia.idprogettorendiconto = progetti.ID"
            sql = sql & vbCrLf & "                INNER JOIN progettitermine ON progetti.ID = progettitermine.ID"
            sql = sql & vbCrLf & " WHERE ("
            ' VB string concatenation turns MC_1 into text, so a whole-number id such as 1234
            ' appears as the literal 1234 in the SQL.
            sql = sql & vbCrLf & "              (Partitadoppia.idconto = " & MC_1 & ") "
            sql = sql & vbCrLf & " )"
            ' NOT EXISTS skips a group when ProgettiTransfers already has a row with the same
            ' account, year, project and sending site. This is what lets repeated runs add only
            ' new groups. Descrizione, currency and rate are not part of this check, so a changed
            ' project title does not create a second row.
            sql = sql & vbCrLf & " AND (NOT EXISTS"
            sql = sql & vbCrLf & "                    (SELECT IdConto"
            sql = sql & vbCrLf & "                     FROM   ProgettiTransfers AS P"
            sql = sql & vbCrLf & "                     WHERE "
            ' Inside this subquery the unqualified names resolve to the inner table P, while the
            ' partitadoppia names refer to the outer row. That makes the test correlated, row by
            ' row.
            sql = sql & vbCrLf & "                     (IdConto = Partitadoppia.IDConto) "
            sql = sql & vbCrLf & "                     AND (ANNO = YEAR(partitadoppia.DataTransazione))"
            sql = sql & vbCrLf & "                     AND (idprogetto = partitadoppia.idprogettorendiconto)"
            sql = sql & vbCrLf & "                     AND (idsedeinvio = partitadoppia.IdSedeAmm)"
            sql = sql & vbCrLf & "                     ))"

            ' The project filter is added only when IsNt reports false for C_Progetto. Otherwise
            ' every project with postings on the account is processed.
            If IsNt(C_Progetto) = False Then
                ' The parenthesis opened here is closed two steps below, so any text from
                ' Stringa_Unione falls inside the same group as the project test. For C_Progetto =
                ' 15 without S_Unione, the fragment reads AND (partitadoppia.idprogettorendiconto
                ' =15 ).
                sql = sql & vbCrLf & " AND (partitadoppia.idprogettorendiconto =" & C_Progetto
                If S_Unione Then
                    ' Stringa_Unione is appended exactly as it is. It must be valid SQL that fits
                    ' after the project test and before the closing parenthesis, or cn.Execute
                    ' fails for this block.
                    sql = sql & vbCrLf & Stringa_Unione
                End If
                sql = sql & vbCrLf & " )"
            End If

            ' The GROUP BY repeats every non-constant SELECT expression, as SQL requires when
            ' plain columns are selected alongside grouping. This gives one row per distinct
            ' combination of the seven values. A newly selected non-constant column must be added
            ' here as well.
            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto"
            sql = sql & vbCrLf & " ,partitadoppia.IDConto "
            sql = sql & vbCrLf & " ,Conti.Nomeconto + ' '+progetti.TitoloBreve"
            sql = sql & vbCrLf & " , YEAR(partitadoppia.DataTransazione)"
            sql = sql & vbCrLf & " , partitadoppia.IdSedeAmm"
            sql = sql & vbCrLf & " , progetti.IdValutaReport"
            sql = sql & vbCrLf & " , progettitermine.TassoBudget"

            On Error GoTo errore

            ' Runs the insert on the shared connection. If it fails, control goes to errore, this
            ' block's rows are not written, and the next block still runs.
            cn.Execute(sql)

        End If

        'MC Transfers tra Progetti
        If IsNt(F_ContoInvii) = False Then
            ' This block has the same shape as the one above, but uses the account from
            ' F_ContoInvii. It runs after the first block, so its NOT EXISTS test also sees the
            ' rows that block just inserted. An account id returned by both functions therefore
            ' gets no second row for the same key.
            Dim MC_1 As Double

            ' As in the first block, the account function is called once in the test and again
            ' here. A failure in this call also leaves MC_1 at 0.
            MC_1 = F_ContoInvii()

            ' Resetting sql loses nothing, because the previous block's statement has already been
            ' executed by this point.
            sql = "INSERT INTO ProgettiTransfers ("
            sql = sql & vbCrLf & " IdProgetto"
            sql = sql & vbCrLf & "            ,IdConto"
            sql = sql & vbCrLf & "            ,Descrizione"
            sql = sql & vbCrLf & "            ,Anno"
            sql = sql & vbCrLf & "            ,idValuta"
            sql = sql & vbCrLf & "            ,Tasso"
            sql = sql & vbCrLf & "            ,IdSedeInvio"
            sql = sql & vbCrLf & "            ,Importo"
            sql = sql & vbCrLf & "            ,Precedente"
            sql = sql & vbCrLf & "            ,Mese1"
            sql = sql & vbCrLf & "            ,Mese2"
            sql = sql & vbCrLf & "            ,Mese3"
            sql = sql & vbCrLf & "            ,Mese4"
            sql = sql & vbCrLf & "            ,Mese5"
            sql = sql & vbCrLf & "            ,Mese6"
            sql = sql & vbCrLf & "            ,Mese7"
            sql = sql & vbCrLf & "            ,Mese8"
            sql = sql & vbCrLf & "            ,Mese9"
            sql = sql & vbCrLf & "            ,Mese10"
            sql = sql & vbCrLf & "            ,Mese11"
            sql = sql & vbCrLf & "            ,Mese12"
            sql = sql & vbCrLf & "            ,Successivo"
            sql = sql & vbCrLf & "            ,Spese1"
            sql = sql & vbCrLf & "            ,Spese2"
            sql = sql & vbCrLf & "            ,Spese3"
            sql = sql & vbCrLf & "            ,Spese4"
            sql = sql & vbCrLf & "            ,Spese5"
            sql = sql & vbCrLf & "            ,Spese6"
            sql = sql & vbCrLf & "            ,Spese7"
            sql = sql & vbCrLf & "            ,Spese8"
            sql = sql & vbCrLf & "            ,Spese9"
            sql = sql & vbCrLf & "            ,Spese10"
            sql = sql & vbCrLf & "            ,Spese11"
            sql = sql & vbCrLf & "            ,Spese12"
            sql = sql & vbCrLf & "            ,SpeseP"
            sql = sql & vbCrLf & "            ,SpeseD"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " SELECT "
            sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto"
            sql = sql & vbCrLf & " ,partitadoppia.IDConto "
            sql = sql & vbCrLf & " ,Conti.Nomeconto + ' '+progetti.TitoloBreve AS Descr"
            sql = sql & vbCrLf & " , YEAR(partitadoppia.DataTransazione) AS Anno "
            sql = sql & vbCrLf & " , progetti.IdValutaReport"
            sql = sql & vbCrLf & " , progettitermine.TassoBudget"
            sql = sql & vbCrLf & " , partitadoppia.IdSedeAmm"
            sql = sql & vbCrLf & " , 0 AS Importo "
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " FROM partitadoppia  INNER JOIN"
            sql = sql & vbCrLf & "                Conti ON conti.IDConto = partitadoppia.IDConto"
            sql = sql & vbCrLf & "                INNER JOIN progetti ON partitadoppia.idprogettorendiconto = progetti.ID"
            sql = sql & vbCrLf & "                INNER JOIN progettitermine ON progetti.ID = progettitermine.ID"
            sql = sql & vbCrLf & " WHERE ("
            ' Only postings on the F_ContoInvii account are considered in this block. The rest of
            ' the WHERE clause and the key are the same as in the first block.
            sql = sql & vbCrLf & "              (Partitadoppia.idconto = " & MC_1 & ") "
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " AND (NOT EXISTS"
            sql = sql & vbCrLf & "                    (SELECT IdConto"
            sql = sql & vbCrLf & "                     FROM   ProgettiTransfers AS P"
            sql = sql & vbCrLf & "                     WHERE "
            sql = sql & vbCrLf & "                     (IdConto = Partitadoppia.IDConto) "
            sql = sql & vbCrLf & "                     AND (ANNO = YEAR(partitadoppia.DataTransazione))"
            sql = sql & vbCrLf & "                     AND (idprogetto = partitadoppia.idprogettorendiconto)"
            sql = sql & vbCrLf & "                     AND (idsedeinvio = partitadoppia.IdSedeAmm)"
            sql = sql & vbCrLf & "                     ))"
            ' The same optional project filter is rebuilt in every block, so C_Progetto, S_Unione
            ' and Stringa_Unione apply in the same way to all five inserts.
            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & " AND (partitadoppia.idprogettorendiconto =" & C_Progetto
                If S_Unione Then
                    sql = sql & vbCrLf & Stringa_Unione
                End If
                sql = sql & vbCrLf & " )"
            End If

            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto"
            sql = sql & vbCrLf & " ,partitadoppia.IDConto "
            sql = sql & vbCrLf & " ,Conti.Nomeconto + ' '+progetti.TitoloBreve"
            sql = sql & vbCrLf & " , YEAR(partitadoppia.DataTransazione)"
            sql = sql & vbCrLf & " , partitadoppia.IdSedeAmm"
            sql = sql & vbCrLf & " , progetti.IdValutaReport"
            sql = sql & vbCrLf & " , progettitermine.TassoBudget"

            ' No On Error line comes just before this call, but the handler set at the start of
            ' the sub still covers it.
            cn.Execute(sql)

        End If

        'MC Crediti  NGO

        If IsNt(F_ProgettiCreditiOng) = False Then
            ' Third block: placeholder rows for postings on the account returned by
            ' F_ProgettiCreditiOng, with the same columns, key and filter as the blocks before it.
            Dim MC_1 As Double

            MC_1 = F_ProgettiCreditiOng()


            ' This statement text matches the other blocks except for the account id. A change to
            ' the column list, the key or the filter must be made in all five blocks to keep their
            ' rows consistent.
            sql = "INSERT INTO ProgettiTransfers ("
            sql = sql & vbCrLf & " IdProgetto"
            sql = sql & vbCrLf & "            ,IdConto"
            sql = sql & vbCrLf & "            ,Descrizione"
            sql = sql & vbCrLf & "            ,Anno"
            sql = sql & vbCrLf & "            ,idValuta"
            sql = sql & vbCrLf & "            ,Tasso"
            sql = sql & vbCrLf & "            ,IdSedeInvio"
            sql = sql & vbCrLf & "            ,Importo"
            sql = sql & vbCrLf & "            ,Precedente"
            sql = sql & vbCrLf & "            ,Mese1"
            sql = sql & vbCrLf & "            ,Mese2"
            sql = sql & vbCrLf & "            ,Mese3"
            sql = sql & vbCrLf & "            ,Mese4"
            sql = sql & vbCrLf & "            ,Mese5"
            sql = sql & vbCrLf & "            ,Mese6"
            sql = sql & vbCrLf & "            ,Mese7"
            sql = sql & vbCrLf & "            ,Mese8"
            sql = sql & vbCrLf & "            ,Mese9"
            sql = sql & vbCrLf & "            ,Mese10"
            sql = sql & vbCrLf & "            ,Mese11"
            sql = sql & vbCrLf & "            ,Mese12"
            sql = sql & vbCrLf & "            ,Successivo"
            sql = sql & vbCrLf & "            ,Spese1"
            sql = sql & vbCrLf & "            ,Spese2"
            sql = sql & vbCrLf & "            ,Spese3"
            sql = sql & vbCrLf & "            ,Spese4"
            sql = sql & vbCrLf & "            ,Spese5"
            sql = sql & vbCrLf & "            ,Spese6"
            sql = sql & vbCrLf & "            ,Spese7"
            sql = sql & vbCrLf & "            ,Spese8"
            sql = sql & vbCrLf & "            ,Spese9"
            sql = sql & vbCrLf & "            ,Spese10"
            sql = sql & vbCrLf & "            ,Spese11"
            sql = sql & vbCrLf & "            ,Spese12"
            sql = sql & vbCrLf & "            ,SpeseP"
            sql = sql & vbCrLf & "            ,SpeseD"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " SELECT "
            sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto"
            sql = sql & vbCrLf & " ,partitadoppia.IDConto "
            sql = sql & vbCrLf & " ,Conti.Nomeconto + ' '+progetti.TitoloBreve AS Descr"
            sql = sql & vbCrLf & " , YEAR(partitadoppia.DataTransazione) AS Anno "
            sql = sql & vbCrLf & " , progetti.IdValutaReport"
            sql = sql & vbCrLf & " , progettitermine.TassoBudget"
            sql = sql & vbCrLf & " , partitadoppia.IdSedeAmm"
            sql = sql & vbCrLf & " , 0 AS Importo "
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " FROM partitadoppia  INNER JOIN"
            sql = sql & vbCrLf & "                Conti ON conti.IDConto = partitadoppia.IDConto"
            sql = sql & vbCrLf & "                INNER JOIN progetti ON partitadoppia.idprogettorendiconto = progetti.ID"
            sql = sql & vbCrLf & "                INNER JOIN progettitermine ON progetti.ID = progettitermine.ID"
            sql = sql & vbCrLf & " WHERE ("
            ' Only the account id differs from the earlier blocks. Postings on any other account
            ' are ignored here.
            sql = sql & vbCrLf & "              (Partitadoppia.idconto = " & MC_1 & ") "
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " AND (NOT EXISTS"
            sql = sql & vbCrLf & "                    (SELECT IdConto"
            sql = sql & vbCrLf & "                     FROM   ProgettiTransfers AS P"
            sql = sql & vbCrLf & "                     WHERE "
            sql = sql & vbCrLf & "                     (IdConto = Partitadoppia.IDConto) "
            sql = sql & vbCrLf & "                     AND (ANNO = YEAR(partitadoppia.DataTransazione))"
            sql = sql & vbCrLf & "                     AND (idprogetto = partitadoppia.idprogettorendiconto)"
            sql = sql & vbCrLf & "                     AND (idsedeinvio = partitadoppia.IdSedeAmm)"
            sql = sql & vbCrLf & "                     ))"

            ' With no project filter, this block can insert rows for every project that has
            ' postings on the account, one per year and site.
            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & " AND (partitadoppia.idprogettorendiconto =" & C_Progetto
                If S_Unione Then
                    sql = sql & vbCrLf & Stringa_Unione
                End If
                sql = sql & vbCrLf & " )"
            End If

            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto"
            sql = sql & vbCrLf & " ,partitadoppia.IDConto "
            sql = sql & vbCrLf & " ,Conti.Nomeconto + ' '+progetti.TitoloBreve"
            sql = sql & vbCrLf & " , YEAR(partitadoppia.DataTransazione)"
            sql = sql & vbCrLf & " , partitadoppia.IdSedeAmm"
            sql = sql & vbCrLf & " , progetti.IdValutaReport"
            sql = sql & vbCrLf & " , progettitermine.TassoBudget"

            ' Rows inserted here count as existing for the NOT EXISTS tests of the two blocks that
            ' follow.
            cn.Execute(sql)

        End If


        'MC Debiti Ong

        If IsNt(F_ContoPrestitiAProgetti) = False Then
            ' Fourth block, keyed on the account from F_ContoPrestitiAProgetti. It is skipped
            ' entirely when IsNt reports true for that id.
            Dim MC_1 As Double

            MC_1 = F_ContoPrestitiAProgetti()


            ' sql starts fresh again. The 36 target columns and the 36 values below must stay
            ' aligned one to one.
            sql = "INSERT INTO ProgettiTransfers ("
            sql = sql & vbCrLf & " IdProgetto"
            sql = sql & vbCrLf & "            ,IdConto"
            sql = sql & vbCrLf & "            ,Descrizione"
            sql = sql & vbCrLf & "            ,Anno"
            sql = sql & vbCrLf & "            ,idValuta"
            sql = sql & vbCrLf & "            ,Tasso"
            sql = sql & vbCrLf & "            ,IdSedeInvio"
            sql = sql & vbCrLf & "            ,Importo"
            sql = sql & vbCrLf & "            ,Precedente"
            sql = sql & vbCrLf & "            ,Mese1"
            sql = sql & vbCrLf & "            ,Mese2"
            sql = sql & vbCrLf & "            ,Mese3"
            sql = sql & vbCrLf & "            ,Mese4"
            sql = sql & vbCrLf & "            ,Mese5"
            sql = sql & vbCrLf & "            ,Mese6"
            sql = sql & vbCrLf & "            ,Mese7"
            sql = sql & vbCrLf & "            ,Mese8"
            sql = sql & vbCrLf & "            ,Mese9"
            sql = sql & vbCrLf & "            ,Mese10"
            sql = sql & vbCrLf & "            ,Mese11"
            sql = sql & vbCrLf & "            ,Mese12"
            sql = sql & vbCrLf & "            ,Successivo"
            sql = sql & vbCrLf & "            ,Spese1"
            sql = sql & vbCrLf & "            ,Spese2"
            sql = sql & vbCrLf & "            ,Spese3"
            sql = sql & vbCrLf & "            ,Spese4"
            sql = sql & vbCrLf & "            ,Spese5"
            sql = sql & vbCrLf & "            ,Spese6"
            sql = sql & vbCrLf & "            ,Spese7"
            sql = sql & vbCrLf & "            ,Spese8"
            sql = sql & vbCrLf & "            ,Spese9"
            sql = sql & vbCrLf & "            ,Spese10"
            sql = sql & vbCrLf & "            ,Spese11"
            sql = sql & vbCrLf & "            ,Spese12"
            sql = sql & vbCrLf & "            ,SpeseP"
            sql = sql & vbCrLf & "            ,SpeseD"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " SELECT "
            sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto"
            sql = sql & vbCrLf & " ,partitadoppia.IDConto "
            sql = sql & vbCrLf & " ,Conti.Nomeconto + ' '+progetti.TitoloBreve AS Descr"
            sql = sql & vbCrLf & " , YEAR(partitadoppia.DataTransazione) AS Anno "
            sql = sql & vbCrLf & " , progetti.IdValutaReport"
            sql = sql & vbCrLf & " , progettitermine.TassoBudget"
            sql = sql & vbCrLf & " , partitadoppia.IdSedeAmm"
            sql = sql & vbCrLf & " , 0 AS Importo "
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " FROM partitadoppia  INNER JOIN"
            sql = sql & vbCrLf & "                Conti ON conti.IDConto = partitadoppia.IDConto"
            sql = sql & vbCrLf & "                INNER JOIN progetti ON partitadoppia.idprogettorendiconto = progetti.ID"
            sql = sql & vbCrLf & "                INNER JOIN progettitermine ON progetti.ID = progettitermine.ID"
            sql = sql & vbCrLf & " WHERE ("
            ' The account id is placed in the WHERE clause as text. Every posting on it
            ' contributes to a group, whatever its amount.
            sql = sql & vbCrLf & "              (Partitadoppia.idconto = " & MC_1 & ") "
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " AND (NOT EXISTS"
            sql = sql & vbCrLf & "                    (SELECT IdConto"
            sql = sql & vbCrLf & "                     FROM   ProgettiTransfers AS P"
            sql = sql & vbCrLf & "                     WHERE "
            sql = sql & vbCrLf & "                     (IdConto = Partitadoppia.IDConto) "
            sql = sql & vbCrLf & "                     AND (ANNO = YEAR(partitadoppia.DataTransazione))"
            sql = sql & vbCrLf & "                     AND (idprogetto = partitadoppia.idprogettorendiconto)"
            sql = sql & vbCrLf & "                     AND (idsedeinvio = partitadoppia.IdSedeAmm)"
            sql = sql & vbCrLf & "                     ))"

            ' The project filter is added inside the WHERE clause before GROUP BY, so it limits
            ' which postings are grouped, not which groups are kept.
            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & " AND (partitadoppia.idprogettorendiconto =" & C_Progetto
                If S_Unione Then
                    sql = sql & vbCrLf & Stringa_Unione
                End If
                sql = sql & vbCrLf & " )"
            End If

            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto"
            sql = sql & vbCrLf & " ,partitadoppia.IDConto "
            sql = sql & vbCrLf & " ,Conti.Nomeconto + ' '+progetti.TitoloBreve"
            sql = sql & vbCrLf & " , YEAR(partitadoppia.DataTransazione)"
            sql = sql & vbCrLf & " , partitadoppia.IdSedeAmm"
            sql = sql & vbCrLf & " , progetti.IdValutaReport"
            sql = sql & vbCrLf & " , progettitermine.TassoBudget"

            ' The result of this insert is not read. The only sign of a failure is the exception
            ' stored by the handler.
            cn.Execute(sql)

        End If

        'MC Debiti >>

        If IsNt(F_ProgettiDebiti_V_Ong) = False Then
            ' Fifth and last block, for the account from F_ProgettiDebiti_V_Ong. It follows the
            ' same rules as the four before it.
            Dim MC_1 As Double

            MC_1 = F_ProgettiDebiti_V_Ong()


            sql = "INSERT INTO ProgettiTransfers ("
            sql = sql & vbCrLf & " IdProgetto"
            sql = sql & vbCrLf & "            ,IdConto"
            sql = sql & vbCrLf & "            ,Descrizione"
            sql = sql & vbCrLf & "            ,Anno"
            sql = sql & vbCrLf & "            ,idValuta"
            sql = sql & vbCrLf & "            ,Tasso"
            sql = sql & vbCrLf & "            ,IdSedeInvio"
            sql = sql & vbCrLf & "            ,Importo"
            sql = sql & vbCrLf & "            ,Precedente"
            sql = sql & vbCrLf & "            ,Mese1"
            sql = sql & vbCrLf & "            ,Mese2"
            sql = sql & vbCrLf & "            ,Mese3"
            sql = sql & vbCrLf & "            ,Mese4"
            sql = sql & vbCrLf & "            ,Mese5"
            sql = sql & vbCrLf & "            ,Mese6"
            sql = sql & vbCrLf & "            ,Mese7"
            sql = sql & vbCrLf & "            ,Mese8"
            sql = sql & vbCrLf & "            ,Mese9"
            sql = sql & vbCrLf & "            ,Mese10"
            sql = sql & vbCrLf & "            ,Mese11"
            sql = sql & vbCrLf & "            ,Mese12"
            sql = sql & vbCrLf & "            ,Successivo"
            sql = sql & vbCrLf & "            ,Spese1"
            sql = sql & vbCrLf & "            ,Spese2"
            sql = sql & vbCrLf & "            ,Spese3"
            sql = sql & vbCrLf & "            ,Spese4"
            sql = sql & vbCrLf & "            ,Spese5"
            sql = sql & vbCrLf & "            ,Spese6"
            sql = sql & vbCrLf & "            ,Spese7"
            sql = sql & vbCrLf & "            ,Spese8"
            sql = sql & vbCrLf & "            ,Spese9"
            sql = sql & vbCrLf & "            ,Spese10"
            sql = sql & vbCrLf & "            ,Spese11"
            sql = sql & vbCrLf & "            ,Spese12"
            sql = sql & vbCrLf & "            ,SpeseP"
            sql = sql & vbCrLf & "            ,SpeseD"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " SELECT "
            sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto"
            sql = sql & vbCrLf & " ,partitadoppia.IDConto "
            sql = sql & vbCrLf & " ,Conti.Nomeconto + ' '+progetti.TitoloBreve AS Descr"
            sql = sql & vbCrLf & " , YEAR(partitadoppia.DataTransazione) AS Anno "
            sql = sql & vbCrLf & " , progetti.IdValutaReport"
            sql = sql & vbCrLf & " , progettitermine.TassoBudget"
            sql = sql & vbCrLf & " , partitadoppia.IdSedeAmm"
            sql = sql & vbCrLf & " , 0 AS Importo "
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " , 0"
            sql = sql & vbCrLf & " FROM partitadoppia  INNER JOIN"
            sql = sql & vbCrLf & "                Conti ON conti.IDConto = partitadoppia.IDConto"
            sql = sql & vbCrLf & "                INNER JOIN progetti ON partitadoppia.idprogettorendiconto = progetti.ID"
            sql = sql & vbCrLf & "                INNER JOIN progettitermine ON progetti.ID = progettitermine.ID"
            sql = sql & vbCrLf & " WHERE ("
            ' Postings on this account that already produced rows in an earlier block, because the
            ' same id was returned there, are skipped by the test below.
            sql = sql & vbCrLf & "              (Partitadoppia.idconto = " & MC_1 & ") "
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " AND (NOT EXISTS"
            sql = sql & vbCrLf & "                    (SELECT IdConto"
            sql = sql & vbCrLf & "                     FROM   ProgettiTransfers AS P"
            sql = sql & vbCrLf & "                     WHERE "
            sql = sql & vbCrLf & "                     (IdConto = Partitadoppia.IDConto) "
            sql = sql & vbCrLf & "                     AND (ANNO = YEAR(partitadoppia.DataTransazione))"
            sql = sql & vbCrLf & "                     AND (idprogetto = partitadoppia.idprogettorendiconto)"
            sql = sql & vbCrLf & "                     AND (idsedeinvio = partitadoppia.IdSedeAmm)"
            sql = sql & vbCrLf & "                     ))"
            ' The filter text is built here exactly as in the earlier blocks, including the
            ' parenthesis that stays open until Stringa_Unione has been added.
            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & " AND (partitadoppia.idprogettorendiconto =" & C_Progetto
                If S_Unione Then
                    sql = sql & vbCrLf & Stringa_Unione
                End If
                sql = sql & vbCrLf & " )"
            End If

            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto"
            sql = sql & vbCrLf & " ,partitadoppia.IDConto "
            sql = sql & vbCrLf & " ,Conti.Nomeconto + ' '+progetti.TitoloBreve"
            sql = sql & vbCrLf & " , YEAR(partitadoppia.DataTransazione)"
            sql = sql & vbCrLf & " , partitadoppia.IdSedeAmm"
            sql = sql & vbCrLf & " , progetti.IdValutaReport"
            sql = sql & vbCrLf & " , progettitermine.TassoBudget"

            ' Last insert. Control then reaches the error check below, whether or not any block
            ' failed.
            cn.Execute(sql)


        End If

        ' When any step failed, the first exception is thrown again here, so the caller learns of
        ' it even though every block was attempted.
        If ErrPrimo IsNot Nothing Then
            ' Turning off the handler first is needed. With errore still active, Throw would be
            ' caught by this sub's own handler, and Resume Next would carry on past it, so the
            ' error would never leave the sub.
            On Error GoTo 0
            Throw ErrPrimo
        End If
        ' Keeps normal flow from running into the handler below.
        Exit Sub
errore:
        ' Resume Next continues at the statement after the one that failed. A failing statement
        ' inside a block, including cn.Execute, is skipped, the next block still runs, and the
        ' first error is passed on to the caller once all blocks have run.
        If ErrPrimo Is Nothing Then ErrPrimo = Err.GetException()
        Resume Next
    End Sub

End Module
