Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes


Public Class Class1

End Class

''' <summary>
''' With manual transaction mode, Revit opens no transaction for this command, so any model change
''' made from the dialog must start and commit its own Transaction.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class extCmd
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim uiapp As UIApplication = commandData.Application
        Dim assemblypathname As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        Dim assemblydirectoryname As String = System.IO.Path.GetDirectoryName(assemblypathname)
        ' run takes the licence list in the order FBR2's palette hands it (runFBManager): licence type,
        ' days left, Pro, installed and latest version, floating XML path, key, the user's type in the
        ' database, floating, computer ID, registered. The licence is what this library's validator finds
        ' for the computer ID the licence form registers; a refusal gives FBR2's unregistered values.
        Dim lv As New QLM.LicenseValidator
        Dim comID As String = "-" & Environment.UserName
        Try
            comID = New frm_LicenseForm().KCGetFirstCPU() & comID
        Catch ex As Exception
        End Try
        Dim registered As Boolean = lv.ValidateLicenseAtStartup(comID, False, "")
        Dim ver As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
        ' The user's type is read from the database run will open, found the way run finds it.
        DLLrunningPath = assemblydirectoryname
        revitVer = uiapp.Application.VersionNumber
        Dim rfr As New runFromRevit()
        Dim userType As String = ""
        DBLoc = rfr.getDBLocation()
        If File.Exists(DBLoc & "\FBDB" & revitVer & ".db") Then
            rfr.openDBConnection(DBLoc)
            Dim cmd As New SQLite.SQLiteCommand("SELECT UserType FROM Users WHERE UPPER(UserName) = UPPER(@UserName)", sqlConnection1)
            cmd.Parameters.AddWithValue("@UserName", Environment.UserName)
            ' A user with no row yet is the one the manager adds as Admin when it opens.
            Dim found As Object = cmd.ExecuteScalar()
            userType = If(found Is Nothing, "Admin", Convert.ToString(found))
        End If
        ' run sets the add-in folder and the version, opens the database and shows the manager; it
        ' blocks until the dialog closes, so Succeeded is returned only afterwards, whatever happened
        ' inside it.
        Call rfr.run(uiapp, New List(Of String) From {If(registered, If(lv.QlmLicenseObject.IsFeatureEnabledEx(0, 2), "Trial Version", If(lv.QlmLicenseObject.IsFeatureEnabledEx(0, 1), "Standard Version", "Pro Version")), "Unregistered Version"),
            If(registered, lv.QlmLicenseObject.DaysLeft, 0).ToString, (Not lv.QlmLicenseObject.IsFeatureEnabledEx(0, 1)).ToString, ver, ver, "", lv.ActivationKey,
            userType, "False", comID, registered.ToString}, False, uiapp.Application.VersionNumber)
        Return Result.Succeeded
    End Function
End Class
