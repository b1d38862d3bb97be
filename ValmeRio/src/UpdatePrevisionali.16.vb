' Recomputes SpeseD in PrevisionaleAnno as Budget less SpeseP and Spese1 to Spese12, then derives
' Successivo from it through a fixed sequence of SQL updates on the shared connection cn. A year
' filter, optionally narrowed to one project, is built once into ApriDbSede.Stringa and reused by
' the subtraction steps, so the statements must run in the order written. Any failing statement is
' saved via SalvaInTxtComando and its error is raised again.
Imports ValmeRio.Funzioni_datadefinitiva
Imports Microsoft.VisualBasic

Imports System.Management
Imports ValmeRio.VariabiliComuni


Partial Module UpdatePrevisionali

    ' RICALCOLA i Successivi su NPW

    Public Sub Update_Successivi(ByVal C_Progetto As Double, ByVal PCHiusi As Boolean)
        ' su errore
        On Error GoTo L0
        ' PCHiusi chooses the years to recompute: from the current year onward when True,
        ' otherwise the years after the year of Id_DataBilancio.
        If PCHiusi = True Then

            ApriDbSede.Stringa = " WHERE ANNO >=" & Year(Today)
        Else

            ApriDbSede.Stringa = "  WHERE  ANNO > " & Year(Id_DataBilancio)
        End If
        ' The project filter is added only when IsNt(C_Progetto) is False; otherwise every project
        ' in the year range is updated.
        If IsNt(C_Progetto) = False Then
            ApriDbSede.Stringa = ApriDbSede.Stringa & vbCrLf & "  AND  idProposta = " & C_Progetto
        End If
        ' su errore
        On Error GoTo L0
        ' SpeseD is reset from Budget and SpeseP first, so each later subtraction starts fresh;
        ' e.g. Budget 1000, SpeseP 200 and twelve months summing to 300 leave SpeseD at 500.
        sql = "Update previsionaleanno Set SpeseD = Budget -SpeseP " & ApriDbSede.Stringa
        cn.Execute(sql)
        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese1  " & ApriDbSede.Stringa
        cn.Execute(sql)

        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese2  " & ApriDbSede.Stringa
        cn.Execute(sql)
        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese3  " & ApriDbSede.Stringa
        cn.Execute(sql)
        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese4  " & ApriDbSede.Stringa
        cn.Execute(sql)
        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese5  " & ApriDbSede.Stringa
        cn.Execute(sql)
        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese6  " & ApriDbSede.Stringa
        cn.Execute(sql)
        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese7  " & ApriDbSede.Stringa
        cn.Execute(sql)
        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese8  " & ApriDbSede.Stringa
        cn.Execute(sql)
        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese9  " & ApriDbSede.Stringa
        cn.Execute(sql)
        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese10  " & ApriDbSede.Stringa
        cn.Execute(sql)
        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese11  " & ApriDbSede.Stringa
        cn.Execute(sql)
        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese12  " & ApriDbSede.Stringa
        cn.Execute(sql)
        ' A NULL operand makes SpeseD NULL under SQL arithmetic; this step turns those values into
        ' 0 and has no year filter, so it touches every year of the selected rows.
        sql = "UPDATE PrevisionaleAnno set SpeseD = 0 where SpeseD Is NULL"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)
        ' Successivo copies SpeseD only in the years outside the recomputed range, using the
        ' complementary comparison for the chosen mode.
        sql = "Update previsionaleanno Set SUCCESSIVO = SpeseD  "
        If PCHiusi = True Then
            sql = sql & vbCrLf & " WHERE ANNO <" & Year(Today)
        Else
            sql = sql & vbCrLf & " WHERE ANNO <= " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto

        End If
        cn.Execute(sql)


        ' This runs after the copy, so for IdRisorsa 1 the row in the year of the project's
        ' IdDateProroga ends with Successivo 0; the next statement zeroes SpeseD for the same
        ' rows.
        sql = "UPDATE PrevisionaleAnno set Successivo = 0"
        sql = sql & vbCrLf & " WHERE ( IdRisorsa = 1) "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        sql = sql & vbCrLf & " and ANNO =  (Select Year(IdDateProroga) from Progetti P Where  id  = Previsionaleanno.idproposta)"

        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno set Spesed = 0"
        sql = sql & vbCrLf & " WHERE ( IdRisorsa = 1) "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        sql = sql & vbCrLf & " and ANNO =  (Select Year(IdDateProroga) from Progetti P Where  id  = Previsionaleanno.idproposta)"

        cn.Execute(sql)
        Exit Sub
L0:
        ' The Err fields are saved before SalvaInTxtComando runs, so the original values survive
        ' that call and can be raised again.
        Dim ErrNumero As Integer = Err.Number
        Dim ErrOrigine As String = Err.Source
        Dim ErrDescrizione As String = Err.Description

        SalvaInTxtComando(sql)

        ' The failing statement is logged and the error is passed on to the caller, so no later
        ' update runs on a partly computed SpeseD.
        Err.Raise(ErrNumero, ErrOrigine, ErrDescrizione)


    End Sub

End Module
