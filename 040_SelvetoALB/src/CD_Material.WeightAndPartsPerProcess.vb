Partial Friend Class CD_Material

    ''' <summary>
    ''' Gross weight of the part; CD_MaterialRelation.DataHasChanged compares it with the backup.
    ''' </summary>
    Friend Property dGrossWeight() As Double

    ''' <summary>
    ''' The parts per process of the instance model as now computed (without a relation, the
    ''' stored quantity). CE5_Save stores it as item 30 of the material attributes, and CE5_Load
    ''' reads it back into lStoredNumberOfPartsPerProcess.
    ''' </summary>
    Friend Function LastViewModel() As String
        Return CStr(lGetNumberOfPartsForInstanceModel())
    End Function

End Class
