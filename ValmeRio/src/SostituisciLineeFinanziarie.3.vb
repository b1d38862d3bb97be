' Deletes fixed batches of rows from the Finanziatore table, one batch per public method. Each
' EliminaRigheFin method builds a single DELETE statement in the shared sql variable, whose WHERE
' clause joins 56 literal IdFinanziatore values with OR, and then runs it once through the shared
' cn connection. The methods share only sql and cn, so they can be called in any order and run
' again; on a repeat run nothing matches the rows already removed. If a run fails, every method
' shows the error text, passes the statement to SalvaInTxtComando and resumes at the Exit Sub that
' follows Execute.
Partial Module SostituisciLineeFinanziarie
    ''' <summary>
    ''' Removes the first batch of this module. A row is deleted when its IdFinanziatore equals any
    ''' of the listed literals. An id with no matching row simply adds nothing to the delete and
    ''' raises no error. cn must already be open when this is called, or Execute fails and the
    ''' handler below runs.
    ''' </summary>
    Public Sub EliminaRigheFin4()
        ' The handler is set before the statement is built, so a failure anywhere in the method,
        ' including a closed or missing cn, ends up in Trappola and not in the caller.
        On Error GoTo Trappola

        ' Only this first condition lacks the OR prefix. Each line after it appends " OR
        ' IdFinanziatore = n", so the clause stays valid as long as the first term stays
        ' unprefixed. If the literal on this line were removed, the next line would need its OR
        ' dropped. The extra spaces around FROM and WHERE do not change the SQL.
        sql = "DELETE FROM  Finanziatore WHERE    IdFinanziatore = 100608"
        ' vbCrLf is only whitespace to the database. It puts each condition on its own line in the
        ' text that SalvaInTxtComando receives when the statement fails.
        sql = sql & vbCrLf & " OR  IdFinanziatore = 3900243"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 2100240"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 3900258"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6600328"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100521"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100522"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100523"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100524"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100152"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100179"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100149"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 2800189"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1200227"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 2800211"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 8200407"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200295"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400412"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400413"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 7500326"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400252"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400249"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 3900211"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 3900193"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 2800210"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400243"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200262"
        ' Worked case: if the table holds ids 100608 and 100609, this batch deletes only 100608.
        ' 100609 is not listed here; it is matched by EliminaRigheFin7.
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100648"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100650"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100652"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100686"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100697"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100576"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100543"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100544"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100511"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100518"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100519"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 7300411"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900282"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100506"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200348"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 7300335"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100673"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 2800208"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 400191"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 400209"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200293"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200390"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200261"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400415"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 400235"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100154"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100153"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100177"
        ' Last of the 56 conditions in this batch. The order of the OR terms does not affect which
        ' rows match, and a literal repeated within the list would change nothing.
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100571"


        ' The statement is sent as one command. The return value and affected-row count are not
        ' read, so the caller cannot tell whether 0 or all 56 ids were found.
        cn.Execute(sql)
        ' Exit Sub keeps the normal path from falling through into the Trappola handler. Without
        ' it, a successful delete would still show a message box and call SalvaInTxtComando.
        Exit Sub

' Reached only through On Error. At this point sql holds the complete statement, because the text
' is finished before Execute is attempted.
Trappola:
        ' The message box blocks until the user dismisses it, so the statement text is handed on
        ' only after that.
        MsgBox(Err.Description)
        ' sql is passed as it stands, so the full 56-term DELETE can be run again from that text
        ' later.
        SalvaInTxtComando(sql)
        ' Resume Next continues after the failing statement. When Execute is the one that failed,
        ' that is the Exit Sub, so the method returns after a single attempt.
        Resume Next

    End Sub


    ''' <summary>
    ''' Second batch, same structure as EliminaRigheFin4 with a different set of 56 ids. Running it
    ''' does not require EliminaRigheFin4 to have run first.
    ''' </summary>
    Public Sub EliminaRigheFin5()
        On Error GoTo Trappola

        ' The opening literal starts the clause without OR. Every literal after it is appended
        ' behind " OR", one per line.
        sql = "DELETE FROM  Finanziatore WHERE    IdFinanziatore = 2800212"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 2800213"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 3900260"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6600290"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100173"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200217"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300250"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100669"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100666"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900286"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300272"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100178"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300234"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900208"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6600288"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300249"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900189"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300206"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100200"
        ' Ids from different prefixes (for example 5400224 and 100200 here) are matched the same
        ' way. Each literal is compared as a whole value against IdFinanziatore.
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400224"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 7000322"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1200197"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1200220"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100707"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100601"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100175"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100694"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200218"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1000198"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 3900242"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6500260"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200287"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200294"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100691"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100169"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100551"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400255"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400254"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100603"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900279"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100514"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900285"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100572"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100660"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1100405"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100508"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100560"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 8200427"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100584"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100513"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100575"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100684"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100547"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1800193"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 8200423"
        ' Final condition of this batch. Adding an id means appending another OR line before
        ' Execute, and the statement grows by one line for each id.
        sql = sql & vbCrLf & " OR  IdFinanziatore = 8200437"

        ' One round trip removes every matching row in the list. Rows whose ids are absent leave
        ' the statement still succeeding, with fewer rows affected.
        cn.Execute(sql)
        ' Prevents the success path from entering the handler below.
        Exit Sub

Trappola:
        ' Err.Description carries the error reported by the connection or runtime for the failed
        ' call.
        MsgBox(Err.Description)
        ' The saved text is the same sql that failed. Because sql is not declared in this method,
        ' it also stays in that shared variable after the method returns.
        SalvaInTxtComando(sql)
        ' After a failed Execute this lands on Exit Sub. There is no retry, and the batch stays
        ' undone until the method is called again.
        Resume Next

    End Sub

    ''' <summary>
    ''' Third batch of 56 ids, built and executed in the same way as the other methods in this
    ''' module.
    ''' </summary>
    Public Sub EliminaRigheFin6()
        On Error GoTo Trappola

        ' This line has fewer spaces after WHERE than the other batches. SQL ignores the
        ' difference, so it matches rows exactly as the others do.
        sql = "DELETE FROM  Finanziatore WHERE  IdFinanziatore = 100671"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100667"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100561"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100693"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100696"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100542"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1100403"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100559"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 8200424"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100690"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100573"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100700"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100186"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200285"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200286"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100541"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 8200426"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100701"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100585"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100562"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1200228"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100216"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100304"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100155"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300269"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 7000323"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100265"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100164"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100185"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 8200425"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1200226"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100591"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100636"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300236"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100529"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300253"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100578"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100600"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100161"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100695"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100263"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100692"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 7900365"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100531"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200292"
        ' Consecutive ids such as 200382, 200384 and 200388 are still listed one by one. Ids that
        ' are left out, for example 200383, are not deleted by this batch.
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200388"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200382"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200384"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 2800215"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100659"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100643"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100644"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100645"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100630"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100631"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100635"

        ' Executed only once the whole clause is assembled, so the database never sees a partial
        ' list of conditions.
        cn.Execute(sql)
        Exit Sub

Trappola:
        MsgBox(Err.Description)
        ' The stored text lets the exact failing DELETE be examined or run again outside the
        ' program.
        SalvaInTxtComando(sql)
        ' Control returns to Exit Sub, and the method ends after the one failed attempt.
        Resume Next

    End Sub


    ''' <summary>
    ''' Fourth batch. Its ids include long consecutive runs, and each is still matched as a separate
    ''' equality term.
    ''' </summary>
    Public Sub EliminaRigheFin7()
        On Error GoTo Trappola

        ' The first term has no OR prefix, which keeps the concatenated clause valid.
        sql = "DELETE FROM  Finanziatore WHERE    IdFinanziatore = 100633"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100605"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100602"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100598"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100592"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100593"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100587"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100588"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100609"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100610"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100625"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100626"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100627"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100628"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100612"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100613"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100614"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100615"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100616"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100617"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100618"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100619"
        ' For a run such as 100612 through 100623, each id is its own OR term. An id inside the
        ' run that is not listed is not deleted.
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100620"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100621"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100622"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100623"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100703"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100704"
        ' 200383 and 200385 are deleted here. This complements EliminaRigheFin6, which lists
        ' 200382, 200384 and 200388.
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200383"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200385"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300247"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100209"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6600425"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200380"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300189"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900273"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900274"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300254"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 2800214"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300252"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1200230"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6300262"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400247"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400246"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6600289"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400410"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6600423"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 7300334"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300256"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300257"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300259"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300260"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6300270"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6300271"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6300395"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6600393"


        ' Any row whose IdFinanziatore matches one of the 56 terms is removed in this single call.
        cn.Execute(sql)
        ' Exit Sub separates the success path from Trappola.
        Exit Sub

Trappola:
        MsgBox(Err.Description)
        ' Called with the complete statement, because the failure can only come at or after
        ' Execute.
        SalvaInTxtComando(sql)
        ' Resuming after Execute reaches Exit Sub, so the method does not run the delete twice.
        Resume Next

    End Sub

    ''' <summary>
    ''' Fifth batch, the last in this module. Like the others, it does not depend on any earlier
    ''' batch having run.
    ''' </summary>
    Public Sub EliminaRigheFin8()
        On Error GoTo Trappola

        ' 6600394 opens the clause. It sits next to 6600393, which EliminaRigheFin7 deletes.
        sql = "DELETE FROM  Finanziatore WHERE    IdFinanziatore = 6600394"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100151"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100162"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100163"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100167"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1200221"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300238"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300239"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300240"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300241"
        ' Terms need not be in numeric order. 4300235 follows 4300238 through 4300241 and still
        ' matches independently.
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300235"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6400260"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5200238"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900257"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200260"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 2100241"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300231"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 3900241"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400226"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400242"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 2800209"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300229"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1100231"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1100232"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900287"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1200435"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100507"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100504"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100498"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300263"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300266"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300267"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300268"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100548"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100549"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100550"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100534"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100535"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100536"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100512"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100530"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100579"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100580"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100582"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100569"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100570"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100564"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100565"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100698"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100683"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100680"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100672"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100676"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100677"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100661"
        ' Closing term of the final batch. Every method in this module ends its list the same way,
        ' followed directly by Execute.
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100647"

        ' Sends the last batch. Unmatched ids are skipped without error, just as in the other
        ' batches.
        cn.Execute(sql)
        ' Keeps a successful run from reaching the message box and SalvaInTxtComando.
        Exit Sub

Trappola:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        ' Returns through Exit Sub after the error has been shown and the statement text handed to
        ' SalvaInTxtComando.
        Resume Next

    End Sub

End Module
