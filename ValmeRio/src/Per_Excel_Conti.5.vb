' Both functions read the current row of an ADO recordset and add a fixed list of its amount
' fields into one Decimal, without moving the cursor. They differ only in which fields they sum.
' The caller must first position the recordset on a valid record. Every listed field must exist in
' that record, since each one is looked up by name.
Imports Microsoft.Office.Interop

Partial Module Per_Excel_Conti


    ''' <summary>
    ''' Sums seventeen fields, including Compensazioni and CostoMae. Signed values can cancel out:
    ''' BudgetTotale 100 and Variazioni -100, with every other field zero, give 0.
    ''' </summary>
    Private Function ImportoRiga(ByRef rcdI As ADODB.Recordset) As Decimal

        ' The function name doubles as the accumulator, so this running total is the value
        ' returned.
        ImportoRiga = 0
        ImportoRiga = ImportoRiga + rcdI.Fields("BudgetTotale").Value
        ImportoRiga = ImportoRiga + rcdI.Fields("Variazioni").Value
        ImportoRiga = ImportoRiga + rcdI.Fields("Compensazioni").Value
        ImportoRiga = ImportoRiga + rcdI.Fields("CostoTotale").Value
        ImportoRiga = ImportoRiga + rcdI.Fields("CostoTotaleCash").Value
        ImportoRiga = ImportoRiga + rcdI.Fields("CostoMae").Value
        ImportoRiga = ImportoRiga + rcdI.Fields("OngMonetario").Value
        ImportoRiga = ImportoRiga + rcdI.Fields("OngValorizzato").Value
        ImportoRiga = ImportoRiga + rcdI.Fields("Terzi").Value
        ImportoRiga = ImportoRiga + rcdI.Fields("Altri").Value
        ImportoRiga = ImportoRiga + rcdI.Fields("ImportoAmmissibile").Value
        ImportoRiga = ImportoRiga + rcdI.Fields("ImportoNonAmmissibile").Value
        ImportoRiga = ImportoRiga + rcdI.Fields("ResiduoAttivo").Value
        ImportoRiga = ImportoRiga + rcdI.Fields("ResiduoImpegnato1").Value
        ImportoRiga = ImportoRiga + rcdI.Fields("SpeseAnticipate").Value
        ImportoRiga = ImportoRiga + rcdI.Fields("CostoTotaleLoco").Value
        ImportoRiga = ImportoRiga + rcdI.Fields("CostoTotaleNonLoco").Value

    End Function

    ''' <summary>
    ''' Sums eighteen fields. The list is the same as ImportoRiga's, without Compensazioni and
    ''' CostoMae, and with BudgetDisponibile, CostoTotaleRipartito and CostoTotaleADebito added.
    ''' </summary>
    Private Function ImportoRigaUn(ByRef rcdI As ADODB.Recordset) As Decimal

        ' Starting at zero keeps the sum exact in Decimal as each field value is added in turn.
        ImportoRigaUn = 0
        ImportoRigaUn = ImportoRigaUn + rcdI.Fields("BudgetTotale").Value
        ImportoRigaUn = ImportoRigaUn + rcdI.Fields("Variazioni").Value
        ImportoRigaUn = ImportoRigaUn + rcdI.Fields("BudgetDisponibile").Value
        ImportoRigaUn = ImportoRigaUn + rcdI.Fields("CostoTotale").Value
        ImportoRigaUn = ImportoRigaUn + rcdI.Fields("CostoTotaleCash").Value
        ImportoRigaUn = ImportoRigaUn + rcdI.Fields("CostoTotaleRipartito").Value
        ImportoRigaUn = ImportoRigaUn + rcdI.Fields("CostoTotaleADebito").Value
        ImportoRigaUn = ImportoRigaUn + rcdI.Fields("OngMonetario").Value
        ImportoRigaUn = ImportoRigaUn + rcdI.Fields("OngValorizzato").Value
        ImportoRigaUn = ImportoRigaUn + rcdI.Fields("Terzi").Value
        ImportoRigaUn = ImportoRigaUn + rcdI.Fields("Altri").Value
        ImportoRigaUn = ImportoRigaUn + rcdI.Fields("ImportoAmmissibile").Value
        ImportoRigaUn = ImportoRigaUn + rcdI.Fields("ImportoNonAmmissibile").Value
        ImportoRigaUn = ImportoRigaUn + rcdI.Fields("ResiduoAttivo").Value
        ImportoRigaUn = ImportoRigaUn + rcdI.Fields("ResiduoImpegnato1").Value
        ImportoRigaUn = ImportoRigaUn + rcdI.Fields("SpeseAnticipate").Value
        ImportoRigaUn = ImportoRigaUn + rcdI.Fields("CostoTotaleLoco").Value
        ImportoRigaUn = ImportoRigaUn + rcdI.Fields("CostoTotaleNonLoco").Value

    End Function

End Module
