#Region " I_Save "
''' <summary>
''' The single save entry point; callers should check the returned flag.
''' </summary>
Public Interface I_Save
    '-----------------------------------
    '   Saves all data objects and returns true if successful
    '-----------------------------------
    Function SaveProject() As Boolean
End Interface
#End Region
