' Holds state shared across this Revit code (the SQLite connection, the Revit application and
' documents, the version string and flags) and the helpers that use it. Group trees are filled
' lazily. LoadEXGroups2Tree or RefreshComboTree adds the top-level nodes and gives each one an
' empty placeholder child when the database shows it has children. beforeGroupNodeExpand later
' replaces that placeholder with the real child rows. dataMineFamily writes a text note and a
' part-atom XML for each family under the user's application-data folder, and FamTxtFiletoDB turns
' a type catalogue text file into FamilyTypes and Parameters rows. sqlConnection1 must hold an
' open connection before getDefaultGlobalValue or FamTxtFiletoDB runs, and revitVer and currentApp
' must be set before dataMineFamily.
Imports System.IO
Imports System.Data.SQLite
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

Module Mod_Shared

    ''' <summary>
    ''' The field is Public, so it and the FBLicInfo property are two routes to the same list, and
    ''' either one can replace it.
    ''' </summary>
    Public vFBLicInfo As List(Of String)
    ''' <summary>
    ''' Backing field for sqlConnection1. getDefaultGlobalValue and FamTxtFiletoDB read it, while
    ''' the tree loaders take their own connection argument, which hides this property inside them.
    ''' </summary>
    Dim vsqlConnection1 As SQLiteConnection
    Dim vcurrentDoc As Autodesk.Revit.DB.Document = Nothing
    ''' <summary>
    ''' Used as a folder level in the paths dataMineFamily writes to, so it has to be set before
    ''' that call.
    ''' </summary>
    Dim vrevitVer As String
    Dim vDBLoc As String

    Private vDLLrunningPath As String = ""
    Public Property DLLrunningPath() As String
        Get
            Return vDLLrunningPath
        End Get
        Set(ByVal value As String)
            vDLLrunningPath = value
        End Set
    End Property

    Public Property FBLicInfo() As List(Of String)
        Get
            Return vFBLicInfo
        End Get
        Set(ByVal value As List(Of String))
            vFBLicInfo = value
        End Set
    End Property

    Public Property sqlConnection1() As SQLiteConnection
        Get
            Return vsqlConnection1
        End Get
        Set(ByVal value As SQLiteConnection)
            vsqlConnection1 = value
        End Set
    End Property

    Public Property currentDoc() As Autodesk.Revit.DB.Document
        Get
            Return vcurrentDoc
        End Get
        Set(ByVal value As Autodesk.Revit.DB.Document)
            vcurrentDoc = value
        End Set
    End Property

    Public Property revitVer() As String
        Get
            Return vrevitVer
        End Get
        Set(ByVal value As String)
            vrevitVer = value
        End Set
    End Property
    Public Property DBLoc() As String
        Get
            Return vDBLoc
        End Get
        Set(ByVal value As String)
            vDBLoc = value
        End Set
    End Property

    Private vcurrentlyIndexing As Boolean = False
    Public Property currentlyIndexing() As Boolean
        Get
            Return vcurrentlyIndexing
        End Get
        Set(ByVal value As Boolean)
            vcurrentlyIndexing = value
        End Set
    End Property

    ''' <summary>
    ''' dataMineFamily reaches the Revit Application through ActiveUIDocument, so it needs this set
    ''' while a document is active.
    ''' </summary>
    Private vcurrentApp As Autodesk.Revit.UI.UIApplication
    Public Property currentApp() As Autodesk.Revit.UI.UIApplication
        Get
            Return vcurrentApp
        End Get
        Set(ByVal value As Autodesk.Revit.UI.UIApplication)
            vcurrentApp = value
        End Set
    End Property


    Private vtemplateDOc As Autodesk.Revit.DB.Document = Nothing
    Public Property templateDOc() As Autodesk.Revit.DB.Document
        Get
            Return vtemplateDOc
        End Get
        Set(ByVal value As Autodesk.Revit.DB.Document)
            vtemplateDOc = value
        End Set
    End Property

    Private vreadLocalImageFile As Boolean = False
    Public Property readLocalImageFile() As Boolean
        Get
            Return vreadLocalImageFile
        End Get
        Set(ByVal value As Boolean)
            vreadLocalImageFile = value
        End Set
    End Property

#Region "Functions"
    'Setup and Grab Data From DB.
    Public Function getDefaultGlobalValue(ByVal var As String) As String

        ' var is placed straight into the SQL because a column name cannot be bound as a
        ' parameter, so it must name a column of Settings.
        Dim mySelectQuery As String = "SELECT " & var & " FROM Settings"
        Using sqlComm As New SQLiteCommand

            sqlComm.CommandText = mySelectQuery
            sqlComm.CommandType = CommandType.Text
            sqlComm.Connection = sqlConnection1

            Using iRes As SQLiteDataReader = sqlComm.ExecuteReader()

                ' The Return inside the loop leaves after the first row, so any later rows in
                ' Settings are ignored. A NULL value comes back as DBNull, whose ToString is "".
                If iRes.HasRows Then
                    While iRes.Read()
                        Return iRes.GetValue(0).ToString
                    End While
                End If
            End Using
        End Using
        ' No rows gives "", the same as a stored empty or NULL value, so callers cannot tell these
        ' cases apart.
        Return ""

    End Function


    ''' <summary>
    ''' Fills a tree with one node per row of UserGroups in UserGroupOrder, adding each node to
    ''' comboTree when one is given and otherwise to baseTree. Each node's children are left for
    ''' beforeGroupNodeExpand to load.
    ''' </summary>
    Public Sub LoadEXGroups2Tree(ByVal baseTree As DevComponents.AdvTree.AdvTree, ByVal comboTree As DevComponents.DotNetBar.Controls.ComboTree, _
                          ByVal sqlConnection1 As SQLiteConnection, ByVal cms As ContextMenuStrip)
        Logger("Started LoadexGroupstoTree")
        ' baseTree is cleared even when the new nodes go into comboTree instead.
        baseTree.Nodes.Clear()

        Dim mySelectQuery As String = "SELECT UserGroupID, UserGroupName FROM UserGroups ORDER BY UserGroupOrder"
        Using sqlComm As New SQLiteCommand

            sqlComm.CommandText = mySelectQuery
            sqlComm.CommandType = CommandType.Text
            sqlComm.Connection = sqlConnection1

            Using iRes As SQLiteDataReader = sqlComm.ExecuteReader()

                While iRes.Read()
                    Dim myNode As New DevComponents.AdvTree.Node
                    Dim tagList As New List(Of String)
                    ' GetString expects text-typed columns, so IDs and names must be stored as
                    ' text.
                    tagList.Add(iRes.GetString(0)) ' ID
                    tagList.Add(iRes.GetString(1)) ' Name
                    ' beforeGroupNodeExpand checks for this marker in the third tag slot.
                    tagList.Add("UserGroup")

                    myNode.Tag = tagList

                    ' Tag is typed as Object, so this indexing is late-bound. The tooltip shows
                    ' the ID and the text shows the name.
                    myNode.Tooltip = myNode.Tag(0)
                    myNode.Text = myNode.Tag(1)
                    myNode.ContextMenu = cms

                    If comboTree Is Nothing Then
                        baseTree.Nodes.Add(myNode)
                    Else
                        comboTree.Nodes.Add(myNode)
                    End If

                    ' Only checks whether any group belongs to this user group. The rows
                    ' themselves are not used here.
                    Dim mySelectQuery2 As String = "SELECT GroupID,GroupName,GroupPar FROM Groups WHERE " & _
                                                    "GroupUser = @GroupUser"
                    Using sqlComm2 As New SQLiteCommand
                        sqlComm2.CommandText = mySelectQuery2
                        sqlComm2.CommandType = CommandType.Text
                        sqlComm2.Connection = sqlConnection1
                        sqlComm2.Parameters.AddWithValue("@GroupUser", iRes.GetString(0))

                        Using iRes2 As SQLiteDataReader = sqlComm2.ExecuteReader()


                            If iRes2.HasRows Then
                                ' An empty placeholder child makes the tree draw an expander.
                                ' beforeGroupNodeExpand clears it before loading the real
                                ' children.
                                myNode.Nodes.Add(New DevComponents.AdvTree.Node)
                            End If
                        End Using
                    End Using

                End While
            End Using
        End Using
        Logger("Finished LoadexGroupstoTree")
    End Sub

    ''' <summary>
    ''' Lists the groups for the user group whose ID is in lbl.Tag(0), then adds a placeholder under
    ''' each group that has children of its own.
    ''' </summary>
    Public Sub RefreshComboTree(ByVal baseTree As DevComponents.AdvTree.AdvTree, ByVal comboTree As DevComponents.DotNetBar.Controls.ComboTree, _
                            ByVal sqlConnection1 As SQLiteConnection, ByVal lbl As Label)

        Dim mySelectQuery As String = "SELECT GroupID, GroupName FROM " & _
                                      "Groups WHERE  GroupUser = @GroupUser AND GroupPar = @GroupPar ORDER BY GroupOrder"
        Using sqlComm As New SQLiteCommand

            sqlComm.CommandText = mySelectQuery
            sqlComm.CommandType = CommandType.Text
            sqlComm.Connection = sqlConnection1
            ' Both parameters receive the same ID, so a group is listed only when its GroupUser
            ' and its GroupPar both equal lbl.Tag(0).
            sqlComm.Parameters.AddWithValue("@GroupUser", lbl.Tag(0).ToString)
            sqlComm.Parameters.AddWithValue("@GroupPar", lbl.Tag(0).ToString)

            Using iRes As SQLiteDataReader = sqlComm.ExecuteReader()

                While iRes.Read()
                    Dim myNode As New DevComponents.AdvTree.Node
                    Dim tagList As New List(Of String)

                    tagList.Add(iRes.GetString(0)) ' ID
                    tagList.Add(iRes.GetString(1)) ' Name

                    'Setup a third item in the node tag that will tell us what user group it is.
                    tagList.Add(lbl.Tag(0).ToString) 'Which UserGroup

                    myNode.Tag = tagList

                    myNode.Tooltip = myNode.Tag(0)
                    myNode.Text = myNode.Tag(1)

                    If comboTree Is Nothing Then
                        baseTree.Nodes.Add(myNode)
                    Else
                        comboTree.Nodes.Add(myNode)
                    End If

                    Dim mySelectQuery2 As String = "SELECT GroupID,GroupName,GroupPar FROM Groups WHERE " & _
                                                    "GroupPar = @GroupPar"
                    Using sqlComm2 As New SQLiteCommand
                        sqlComm2.CommandText = mySelectQuery2
                        sqlComm2.CommandType = CommandType.Text
                        sqlComm2.Connection = sqlConnection1
                        sqlComm2.Parameters.AddWithValue("@GroupPar", iRes.GetString(0))

                        Using iRes2 As SQLiteDataReader = sqlComm2.ExecuteReader()

                            If iRes2.HasRows Then
                                myNode.Nodes.Add(New DevComponents.AdvTree.Node)
                            End If
                        End Using
                    End Using
                End While
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Loads the direct children of pn when it expands and gives each child a placeholder if it has
    ''' children too, so the tree is read one level per expand.
    ''' </summary>
    Public Sub beforeGroupNodeExpand(ByVal pn As DevComponents.AdvTree.Node, ByVal sqlConnection1 As SQLiteConnection)

        ' Removes the placeholder, or children loaded earlier, so repeated expands do not pile up
        ' duplicates.
        pn.Nodes.Clear()
        'Check if current USerGroup is system or user.
        If pn.Tag(2) = "UserGroup" Then
            ' Both branches run the same query, which selects the groups whose GroupPar is pn's
            ' ID. Nodes from RefreshComboTree hold a user group ID in Tag(2) and so take the Else
            ' branch.
            Dim mySelectQuery As String = "SELECT GroupID,GroupName,GroupPar FROM Groups WHERE " & _
                                            "GroupPar = @GroupPar ORDER BY GroupOrder"
            Using sqlComm4 As New SQLiteCommand
                sqlComm4.CommandText = mySelectQuery
                sqlComm4.CommandType = CommandType.Text
                sqlComm4.Connection = sqlConnection1
                sqlComm4.Parameters.AddWithValue("@GroupPar", pn.Tag(0))

                Using iRes4 As SQLiteDataReader = sqlComm4.ExecuteReader()

                    While iRes4.Read()
                        Dim myNode As New DevComponents.AdvTree.Node
                        Dim tagList As New List(Of String)
                        tagList.Add(iRes4.GetString(0)) ' ID
                        tagList.Add(iRes4.GetString(1)) ' Name
                        ' The third slot holds the parent ID, not "UserGroup", so these nodes take
                        ' the Else branch when they are expanded in turn.
                        tagList.Add(iRes4.GetString(2)) 'ParentGroupID

                        myNode.Tag = tagList
                        myNode.Tooltip = myNode.Tag(0)
                        myNode.Text = myNode.Tag(1)

                        pn.Nodes.Add(myNode)

                        Dim mySelectQuery3 As String = "SELECT GroupID,GroupName,GroupPar FROM Groups WHERE " & _
                                                        "GroupPar = @GroupPar"
                        Using sqlComm3 As New SQLiteCommand
                            sqlComm3.CommandText = mySelectQuery3
                            sqlComm3.CommandType = CommandType.Text
                            sqlComm3.Connection = sqlConnection1
                            sqlComm3.Parameters.AddWithValue("@GroupPar", myNode.Tag(0))

                            Using iRes3 As SQLiteDataReader = sqlComm3.ExecuteReader()



                                ' A placeholder is added only when this child has children of its
                                ' own, which keeps the lazy loading going one level deeper.
                                If iRes3.HasRows Then
                                    myNode.Nodes.Add(New DevComponents.AdvTree.Node)
                                End If
                            End Using
                        End Using

                    End While
                End Using
            End Using

        Else

            Dim mySelectQuery As String = "SELECT GroupID,GroupName,GroupPar FROM Groups WHERE " & _
                                          "GroupPar = @GroupPar ORDER BY GroupOrder"
            Using sqlComm4 As New SQLiteCommand
                sqlComm4.CommandText = mySelectQuery
                sqlComm4.CommandType = CommandType.Text
                sqlComm4.Connection = sqlConnection1
                sqlComm4.Parameters.AddWithValue("@GroupPar", pn.Tag(0))

                Using iRes4 As SQLiteDataReader = sqlComm4.ExecuteReader()

                    While iRes4.Read()
                        Dim myNode As New DevComponents.AdvTree.Node
                        Dim tagList As New List(Of String)
                        tagList.Add(iRes4.GetString(0)) ' ID
                        tagList.Add(iRes4.GetString(1)) ' Name
                        tagList.Add(iRes4.GetString(2)) 'ParentGroupID

                        myNode.Tag = tagList
                        myNode.Tooltip = myNode.Tag(0)
                        myNode.Text = myNode.Tag(1)

                        pn.Nodes.Add(myNode)

                        Dim mySelectQuery3 As String = "SELECT GroupID,GroupName,GroupPar FROM Groups WHERE " & _
                                                        "GroupPar = @GroupPar"
                        Using sqlComm3 As New SQLiteCommand
                            sqlComm3.CommandText = mySelectQuery3
                            sqlComm3.CommandType = CommandType.Text
                            sqlComm3.Connection = sqlConnection1
                            sqlComm3.Parameters.AddWithValue("@GroupPar", myNode.Tag(0))

                            Using iRes3 As SQLiteDataReader = sqlComm3.ExecuteReader()



                                If iRes3.HasRows Then
                                    myNode.Nodes.Add(New DevComponents.AdvTree.Node)
                                End If
                            End Using
                        End Using

                    End While
                End Using
            End Using

        End If

    End Sub
    ''' <summary>
    ''' Returns the files directly inside dir, not in subfolders, whose extension matches one given.
    ''' For example, (d, ".rfa", ".txt") keeps Door.rfa and notes.txt.
    ''' </summary>
    Public Function GetFilesByExtensions(ByVal dir As DirectoryInfo, ByVal ParamArray extensions As String()) As IEnumerable(Of FileInfo)

        If extensions Is Nothing Then
            Throw New ArgumentNullException("extensions")
        End If

        Dim files As IEnumerable(Of FileInfo) = dir.EnumerateFiles()
        ' FileInfo.Extension includes the dot and Contains compares case-sensitively, so ".RFA"
        ' does not match ".rfa". The filter is lazy and runs only when the caller iterates.
        Return files.Where(Function(f) extensions.Contains(f.Extension))
    End Function

    ''' <summary>
    ''' Writes a text note and a part-atom XML for one family file into the application-data xml
    ''' folder for revitVer. Any exception is swallowed, so a failure leaves whatever part was
    ''' already written.
    ''' </summary>
    Public Sub dataMineFamily(ByVal fi As FileInfo, ByVal famGUID As String)
        Try


            ' The writer opens in append mode, so every call on Door.rfa adds another GUID and
            ' path block to xml\Door.txt. Replace is case-sensitive, so only a lowercase .rfa is
            ' swapped.
            Dim EXfilesw As New IO.StreamWriter(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml\" & fi.Name.Replace(".rfa", ".txt"), True)
            EXfilesw.WriteLine(famGUID)
            EXfilesw.WriteLine(fi.FullName)
            ' A text file next to the family with the same base name is recorded by its path only.
            ' Its contents are not copied.
            If IO.File.Exists(fi.FullName.Replace(".rfa", ".txt")) Then
                EXfilesw.WriteLine(fi.FullName.Replace(".rfa", ".txt"))
            End If

            ' The writer is closed before the part atom is extracted to the matching .xml file in
            ' the same folder.
            EXfilesw.Close()

            'Collect Shared Par info

            currentApp.ActiveUIDocument.Document.Application.ExtractPartAtomFromFamilyFile(fi.FullName, System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\" & revitVer & "\xml\" & fi.Name.Replace(".rfa", ".xml"))
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reads a type catalogue file. The first non-blank line is the header, and each later line
    ''' becomes a FamilyTypes row, plus one Parameters row per header entry when computeParms is
    ''' True. famname is not read.
    ''' </summary>
    Private Sub FamTxtFiletoDB(ByVal txtfile As String, ByVal famID As String, ByVal computeParms As Boolean, famname As String)
        Using EXfilesr As New System.IO.StreamReader(txtfile)
            Dim ReadLine As String = EXfilesr.ReadLine
            Dim ParLine As Boolean = False

            Dim parDelm As String = "##"
            Dim lstTypeParams As New List(Of cl_txtcatparmds)

            While Not ReadLine Is Nothing
                ' Blank lines are skipped anywhere and never count as the header.
                If ReadLine = "" Then
                    ReadLine = EXfilesr.ReadLine

                    Continue While
                End If
                If ParLine = False Then

                    ' Each header entry has the form name##type##unit. For example,
                    ' "Width##Length##mm,Height##Length##mm" gives two entries. An entry with
                    ' fewer than three parts throws outside any Try.
                    Dim Splitter() As String = Split(ReadLine, ",")
                    For Each s As String In Splitter
                        If Not s = "" Then
                            Dim xxma() As String = Split(s, parDelm)
                            Dim tParams As New cl_txtcatparmds
                            tParams.PName = xxma(0)
                            tParams.PType = xxma(1)
                            tParams.PUnit = xxma(2)
                            lstTypeParams.Add(tParams)
                        End If

                    Next

                    ' Only the first non-blank line is treated as the header, and every later line
                    ' is a data row.
                    ParLine = True
                Else
                    ' For example, with the header above, "T1,100,200" creates type T1 with Width
                    ' 100 and Height 200.
                    Dim Splitter() As String = Split(ReadLine, ",")

                    Dim tName As String = Splitter(0)
                    ' Every row gets a fresh GUID, so importing the same file twice creates a
                    ' second set of types.
                    Dim tID As String = Guid.NewGuid.ToString()

                    Dim ctypeCom As String = "INSERT INTO [FamilyTypes] ([TypeID],[FamilyID],[TypeName]) VALUES(@TypeID, @FamilyID, @TypeName)"

                    Dim SqlQueryType2 As New SQLiteCommand
                    SqlQueryType2.CommandText = ctypeCom
                    SqlQueryType2.CommandType = CommandType.Text
                    SqlQueryType2.Connection = sqlConnection1
                    SqlQueryType2.Parameters.AddWithValue("@TypeID", tID)
                    SqlQueryType2.Parameters.AddWithValue("@FamilyID", famID)
                    SqlQueryType2.Parameters.AddWithValue("@TypeName", tName)

                    SqlQueryType2.ExecuteNonQuery()
                    ' When computeParms is False, only the type names are stored.
                    If computeParms = True Then
                        ' Values start at index 1 because Splitter(0) holds the type name. Header
                        ' entry n pairs with field n+1.
                        Dim i As Integer = 1
                        For Each p As cl_txtcatparmds In lstTypeParams
                            Dim tParName As String = ""
                            Dim tParUnit As String = ""
                            Dim tParType As String = ""

                            Dim tParVal As String = ""
                            Try
                                tParName = p.PName
                                tParUnit = p.PUnit
                                tParType = p.PType

                                ' A row with fewer values than header entries makes this index
                                ' throw. The exception is caught, and the parameter is still
                                ' inserted with an empty value.
                                tParVal = Splitter(i)
                            Catch ex As Exception

                            End Try
                            i += 1


                            Dim tParGuid As String = Guid.NewGuid.ToString()
                            Dim parCom As String = "INSERT INTO [Parameters] ([parmID],[typeID],[familyID],[parmName],[parmUnit],[parmType],[parmValue]) VALUES(@parmID, @typeID, @familyID, @parmName, @parmUnit, @parmType, @parmValue)"
                            Dim SqlQueryParm2 As New SQLiteCommand
                            SqlQueryParm2.CommandText = parCom
                            SqlQueryParm2.CommandType = CommandType.Text
                            SqlQueryParm2.Connection = sqlConnection1
                            SqlQueryParm2.Parameters.AddWithValue("@parmID", tParGuid)
                            SqlQueryParm2.Parameters.AddWithValue("@typeID", tID)
                            SqlQueryParm2.Parameters.AddWithValue("@familyID", famID)
                            SqlQueryParm2.Parameters.AddWithValue("@parmName", tParName)
                            SqlQueryParm2.Parameters.AddWithValue("@parmUnit", tParUnit)
                            SqlQueryParm2.Parameters.AddWithValue("@parmType", tParType)
                            SqlQueryParm2.Parameters.AddWithValue("@parmValue", tParVal)
                            SqlQueryParm2.ExecuteNonQuery()

                        Next


                    End If

                End If


                ReadLine = EXfilesr.ReadLine

            End While
        End Using

    End Sub

    ''' <summary>
    ''' Appends a timestamped line to the day's journal and swallows any error, so a failure to log
    ''' never stops the caller.
    ''' </summary>
    Sub Logger(ByVal str As String)
        Try
            ' The file is named by day of year, so 14 February gives Journal_45.txt, and the same
            ' day in another year appends to that same file.
            Dim filew As New IO.StreamWriter(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\TORBEFEN R2\Journals\Journal_" & Date.Today.DayOfYear.ToString & ".txt", True)
            filew.WriteLine(Date.Now.ToShortDateString & " " & Date.Now.ToLongTimeString & " -> " & str)

            filew.Close()
        Catch ex As Exception

        End Try
    End Sub

#End Region
End Module
