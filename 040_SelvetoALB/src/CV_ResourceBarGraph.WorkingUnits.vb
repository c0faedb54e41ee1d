''' <summary>
''' The other half of CV_ResourceBarGraph: the working units drawn as columns, in column order.
''' </summary>
Partial Friend Class CV_ResourceBarGraph

    Friend m_listWorkingUnits As List(Of CD_WorkingUnit)

End Class
