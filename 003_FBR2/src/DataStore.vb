Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.UI

Module dataStore
    Public Function createDataSchema() As Schema
        Try
            ' Schema.Lookup finds a schema already registered in this Revit session, and returning
            ' it avoids building a second schema with the same GUID, which Revit does not allow.
            Dim existingSchema As Schema = Schema.Lookup(New Guid("0f003a81-4b7f-42cf-a49b-26985a4cef07"))
            If existingSchema IsNot Nothing Then Return existingSchema
            Dim schemaBuilder As New SchemaBuilder(New Guid("0f003a81-4b7f-42cf-a49b-26985a4cef07"))
            ' allow anyone to read the object
            schemaBuilder.SetReadAccessLevel(AccessLevel.Public)
            ' allow anyone to write the object
            schemaBuilder.SetWriteAccessLevel(AccessLevel.Public)
            schemaBuilder.SetVendorId("CALRATO")
            ' Create a schema for a Schema name.
            schemaBuilder.SetSchemaName("PBrowser")

            ' One Byte array field holds the whole stored file; the name "Data" is what
            ' saveDataToPI and getDataFromPI pass to GetField, so all three must stay in step.
            Dim msFieldName As FieldBuilder = schemaBuilder.AddArrayField("Data", GetType(Byte))
            msFieldName.SetDocumentation("Stored file data")

            ' Finish registers the schema in the session, so later Lookup calls with this GUID,
            ' including the one in StorageExistsQuick, find it.
            Dim returnSchema As Schema = schemaBuilder.Finish()
            Return returnSchema
        Catch ex As Exception
            ' On any failure the stack trace is shown and the function ends without a Return, so
            ' the caller receives Nothing.
            MsgBox(ex.StackTrace.ToString)
            MsgBox(ex.StackTrace.ToString)
        End Try
    End Function

    Public Function StorageExistsQuick() As Boolean
        ' Only tells whether the schema is registered in the running session, not whether any
        ' document holds stored data.
        Dim ownSchema As Schema = Schema.Lookup(New Guid("0f003a81-4b7f-42cf-a49b-26985a4cef07"))
        If (ownSchema IsNot Nothing) Then Return True Else Return False
    End Function

    Public Function StorageExistSlow(doc As Document) As Boolean
        'Go through all Entity schemas, linked to project information
        Dim schemas As IList(Of Schema) = Schema.ListSchemas()

        Dim curProjectInformation As ProjectInfo = doc.ProjectInformation
        ' Every schema registered in the session is tried, not only the one built above, so a
        ' valid entity from any schema on Project Information gives True.
        For Each schema As Schema In schemas
            Dim entity As Entity = curProjectInformation.GetEntity(schema)
            If entity.IsValid Then Return True
        Next
        Return False
    End Function

    Public Sub saveDataToPI(filename As String, doc As Document, schema As Schema)
        'byte[] to save as data
        Dim dataToSave() As Byte = IO.File.ReadAllBytes(filename)
        Dim filepath As String = IO.Path.GetDirectoryName(filename)
        filename = IO.Path.GetFileName(filename)

        'Save With extensible storage
        Dim entity As New Entity(schema)
        Dim tx_store = New Transaction(doc, "MIVETRO Set Tabs")
        ' The entity is filled before the transaction starts because only SetEntity changes the
        ' document; array fields are set through IList(Of Byte), hence the cast.
        entity.Set(schema.GetField("Data"), CType(dataToSave, IList(Of Byte)))
        tx_store.Start()
        ' SetEntity replaces any entity of this schema already on Project Information, so a
        ' document keeps only the most recently saved file.
        doc.ProjectInformation.SetEntity(entity)
        tx_store.Commit()
    End Sub

    Public Sub getDataFromPI(filepath As String, doc As Document, schema As Schema)
        Try
            Dim entity As Entity = doc.ProjectInformation.GetEntity(schema)
            ' ToArray turns the stored IList(Of Byte) into the array WriteAllBytes needs,
            ' recreating the saved file byte for byte at filepath.
            Dim retrievedData() As Byte = entity.Get(Of IList(Of Byte))(schema.GetField("Data")).ToArray
            IO.File.WriteAllBytes(filepath, retrievedData)
        Catch ex As Exception
            ' Any failure in reading the entity or writing the file lands here and
            ' writeblankTabData runs instead, so no exception reaches the caller.
            writeblankTabData()
        End Try
    End Sub
End Module
