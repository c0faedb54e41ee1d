' Writes balanced processes to an XML change file as process-to-workplace assignments. SaveProject
' goes through every process of every variant, and for each balanced one WriteToModel adds one
' relation linking the process's real OID to its workplace's real OID. All relations go into a
' single relation-section change, and Serialize writes it to a path derived from an environment
' variable. Errors are reported, and False is returned.
Imports V6_XMLTypeModel_xp3
Imports V6_XMLSerialization

Public Class CV6_Save
    Implements I_Save

    Public Function SaveProject() As Boolean Implements I_Save.SaveProject
        ' create change object
        Dim vProjectChange As New ProjectChange
        Dim vRelationSectionChange As New RelationSectionChange
        Try

            For Each oProductVariant As CD_ProductVariant In oCDAta.colProductVariant

                For Each oProcess As CD_Process In oProductVariant.collProcessGraph

                    ' A process that is not balanced is left out of the file.
                    If oProcess.IsBalanced() Then
                        WriteToModel(vRelationSectionChange, oProcess)
                    End If
                Next

            Next
            vProjectChange.relationSectionChange = vRelationSectionChange
            Serialize(vProjectChange)
            Return True
        Catch ex As Exception

            ' After reporting, the function ends and returns Boolean's default, False.
            Call gReportErrorEx(ex, False, 16)
        End Try
    End Function

    Private Sub WriteToModel(vRelationSectionChange As RelationSectionChange, oProcess As CD_Process)
        Dim vRelation As Proc_runningon_plant
        vRelation = New Proc_runningon_plant
        vRelation.IDProcess = oProcess.sOIDReal
        ' Assumes every balanced process has a workplace.
        vRelation.IDPlant = oProcess.oWorkplace.sOIDReal()
        vRelationSectionChange.CollectionOf_proc_runningon_plant.Add(vRelation)
    End Sub

    Private Sub Serialize(vProjectChange As ProjectChange)
        Dim pathToXML As String = GetPathToXMLfile("01")
        Dim vSerializer As New V6_XMLSerialization.V6_XMLSerializer
        vSerializer.WriteType(Of V6_XMLTypeModel_xp3.ProjectChange)(vProjectChange, pathToXML)
    End Sub

    ''' <summary>
    ''' Adds the suffix before the extension of the path held in Path_V5_ALB_XMLFILE; for example,
    ''' dir\proj.xml with "01" becomes dir\proj01.xml.
    ''' </summary>
    Private Function GetPathToXMLfile(fileAppendix As String) As String
        Dim key As String = "Path_V5_ALB_XMLFILE"
        Dim pathToXML As String = Environment.GetEnvironmentVariable(key)
        Dim fileNameWithoutExtension As String = System.IO.Path.GetFileNameWithoutExtension(pathToXML)
        Dim directory As String = System.IO.Path.GetDirectoryName(pathToXML)
        Dim extension As String = System.IO.Path.GetExtension(pathToXML)
        Dim mySpecificFileName As String = fileNameWithoutExtension & fileAppendix & extension
        pathToXML = directory + System.IO.Path.DirectorySeparatorChar + mySpecificFileName
        Return pathToXML
    End Function



End Class
