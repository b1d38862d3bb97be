' Recomputes the Successivo column of previsionaleanno through SQL updates, sent on the shared
' connection cn and built in the shared sql variable. Successivo is the part of each row's Budget
' not covered by Precedente and the twelve monthly amounts Mese1 to Mese12.
' Update_SuccessiviOpenCY works on one year. UpdateArrotPrev moves a small leftover of 0 to 10
' into the month of the project's IdDateProroga, within that date's year, and then zeroes
' Successivo there. Both limit their updates to one IdProposta only when IsNt(C_Progetto) returns
' False, and each method's statements depend on running in the order shown.
Partial Module UpdatePrevisionali

    ''' <summary>
    ''' Computes Successivo as Budget minus Precedente minus each monthly amount, one statement per
    ''' month. For example, Budget 1000, Precedente 200 and twelve months of 50 leave 1000 - 200 -
    ''' 600 = 200.
    ''' </summary>
    Public Sub Update_SuccessiviOpenCY(ByVal C_Progetto As Double, ByVal AnnoC As Integer)

        ' A failed command is written to the text log and raised to the caller, so later steps do
        ' not run.
        On Error GoTo errori

        sql = "Update previsionaleanno Set Successivo = Budget -Precedente "

        sql = sql & vbCrLf & " WHERE ANNO = " & AnnoC

        ' When IsNt(C_Progetto) is False the update is limited to that IdProposta; otherwise it
        ' covers every row of year AnnoC. Each later statement repeats the same test.
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        ' This statement must come before the month subtractions because it resets Successivo from
        ' Budget; running only the later statements again would subtract the months a second time.
        cn.Execute(sql)

        ' If a Mese value is NULL, the SQL subtraction yields NULL and Successivo stays NULL
        ' through the remaining months; with Mese3 NULL, passes 3 to 12 all leave NULL.
        sql = "Update previsionaleanno Set Successivo = Successivo -Mese1  "
        sql = sql & vbCrLf & " WHERE ANNO = " & AnnoC
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set Successivo = Successivo -Mese2  "
        sql = sql & vbCrLf & " WHERE ANNO = " & AnnoC
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set Successivo = Successivo -Mese3  "
        sql = sql & vbCrLf & " WHERE ANNO = " & AnnoC
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set Successivo = Successivo -Mese4  "
        sql = sql & vbCrLf & " WHERE ANNO = " & AnnoC
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set Successivo = Successivo -Mese5  "
        sql = sql & vbCrLf & " WHERE ANNO = " & AnnoC
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set Successivo = Successivo -Mese6  "
        sql = sql & vbCrLf & " WHERE ANNO = " & AnnoC
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set Successivo = Successivo -Mese7  "
        sql = sql & vbCrLf & " WHERE ANNO = " & AnnoC
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set Successivo = Successivo -Mese8  "
        sql = sql & vbCrLf & " WHERE ANNO = " & AnnoC
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set Successivo = Successivo -Mese9  "
        sql = sql & vbCrLf & " WHERE ANNO = " & AnnoC
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set Successivo = Successivo -Mese10  "
        sql = sql & vbCrLf & " WHERE ANNO = " & AnnoC
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set Successivo = Successivo -Mese11  "
        sql = sql & vbCrLf & " WHERE ANNO = " & AnnoC
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set Successivo = Successivo -Mese12  "
        sql = sql & vbCrLf & " WHERE ANNO = " & AnnoC
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        ' Zeroes the NULLs left by the subtractions; it has no ANNO filter, so in-scope rows of
        ' any year with a NULL Successivo are set as well.
        sql = "Update previsionaleanno Set Successivo = 0   WHERE Successivo IS NULL"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)


        ' Repeats the zeroing over the whole table, with no project or year filter.
        sql = "UPDATE PrevisionaleAnno set Successivo = 0 where Successivo Is NULL"

        cn.Execute(sql)

        Exit Sub

errori:
        ' The error is kept first: SalvaInTxtComando calls IsNt, which clears Err.
        Dim ErrNumero As Integer = Err.Number
        Dim ErrOrigine As String = Err.Source
        Dim ErrDescrizione As String = Err.Description

        ' sql still holds the command that failed, so that text is logged before the error is
        ' raised again with its original number, source and description.
        SalvaInTxtComando(sql)
        Err.Raise(ErrNumero, ErrOrigine, ErrDescrizione)

    End Sub

    ''' <summary>
    ''' Works only on rows whose ANNO equals the year of the project's IdDateProroga, found through
    ''' a correlated subquery on Progetti by id = idproposta.
    ''' </summary>
    Public Sub UpdateArrotPrev(ByVal C_Progetto As Double)

        ' Budget 1000, Precedente 200 and months summing to 795 give a leftover of 5, which passes
        ' the 0 to 10 test and is stored in Successivo. A leftover of 12, or a NULL one, leaves
        ' Successivo unchanged.
        sql = "Update previsionaleanno Set Successivo " & vbNullString & " ="
        sql = sql & vbCrLf & " (budget - Precedente-Mese1-Mese2- Mese3- Mese4- Mese5- Mese6- Mese7- Mese8- Mese9- Mese10- Mese11- Mese12) "
        sql = sql & vbCrLf & " WHERE (budget - Precedente-Mese1-Mese2- Mese3- Mese4- Mese5- Mese6- Mese7- Mese8- Mese9- Mese10- Mese11- Mese12) between 0 and 10 "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        sql = sql & vbCrLf & " and ANNO = " & " (Select Year(IdDateProroga) from Progetti P Where " & "" & " id  = Previsionaleanno." & "" & "idproposta" & ")"
        cn.Execute(sql)

        ' Each pass writes one Mese column and only hits rows whose end date falls in that month.
        ' This sets a NULL end month to 0 on rows of the end year, so the leftover can be added to it.
        For i As Integer = 1 To 12

            sql = "Update previsionaleanno Set Mese" & i & vbNullString & "  =0 "
            sql = sql & vbCrLf & " Where ANNO = " & " (Select Year(IdDateProroga) from Progetti P Where " & "" & " id  = Previsionaleanno." & "" & "idproposta" & ")"
            sql = sql & vbCrLf & " and" & " (Select Month(IdDateProroga) from Progetti P Where " & "" & " id  = Previsionaleanno." & "" & "idproposta" & ")=" & i
            sql = sql & vbCrLf & " and Mese" & i & " IS NULL"
            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & " AND  "
                sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
            End If
            cn.Execute(sql)

        Next i


        ' The end month ends up holding its own amount plus Successivo. Rows whose
        ' Successivo was not rewritten above are tested on their stored value.
        For i As Integer = 1 To 12
            ' The month subquery matches only one i per row, so each row is increased in at most
            ' one of the twelve passes; in the example above with an end date in June, Mese6 goes
            ' from 60 to 65.
            sql = "Update previsionaleanno Set Mese" & i & vbNullString & "  =Mese" & i & " + Successivo "
            sql = sql & vbCrLf & " Where Successivo between 0 and 10"
            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & " AND  "
                sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
            End If

            sql = sql & vbCrLf & " and ANNO = " & " (Select Year(IdDateProroga) from Progetti P Where " & "" & " id  = Previsionaleanno." & "" & "idproposta" & ")"
            sql = sql & vbCrLf & " and" & " (Select Month(IdDateProroga) from Progetti P Where " & "" & " id  = Previsionaleanno." & "" & "idproposta" & ")=" & i
            cn.Execute(sql)
        Next i
        ' Runs after the additions because they read Successivo; it zeroes Successivo on every
        ' end-year row in scope, whether or not a leftover was moved.
        sql = "Update previsionaleanno Set Successivo " & vbNullString & " =0 " _
            & " WHERE ANNO = " & " " & " (Select Year(IdDateProroga) from Progetti P Where " & "" & " id  = Previsionaleanno." & "" & "idproposta" & ")  "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        Exit Sub

        SalvaInTxtComando(sql)
        Resume Next

    End Sub

End Module
