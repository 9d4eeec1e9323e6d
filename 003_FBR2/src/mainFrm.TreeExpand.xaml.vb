' Fills a subfolder node of the family browser tree when it is expanded, combining .rfa files
' found in the folder on disk with families linked to that subfolder in the SQLite database. Each
' family's database record supplies a thumbnail, and badges for Revit version, live state and sync
' state are drawn over it, depending on flags in the Settings table. Families that have more than
' one type get child nodes for those types, read from a catalog file beside the family or from the
' FamilyTypes table. The sorted list is also kept in currentTabfamNodeLst, and every query runs on
' the shared sharedVars.sqlConnection1.
Option Explicit On
Imports Autodesk.Revit.UI
Imports System.IO
Imports Autodesk.Revit.DB
Imports System.Data
Imports System.Data.SQLite
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports System.Drawing.Bitmap
Imports System.Windows.Forms.Control
Imports DevComponents.WpfEditors
Imports System.Text
Partial Public Class mainFrm
    Inherits System.Windows.Controls.Page
    Implements Autodesk.Revit.UI.IDockablePaneProvider

    ''' <summary>
    ''' AdvTree expand handler. Only nodes whose Tag is a cl_SubFolder are rebuilt; all other nodes
    ''' expand unchanged. Family nodes are appended after getSubFoldersforSubFolder has run on the
    ''' freshly cleared node.
    ''' </summary>
    Private Sub beforeTreeNodeExpand(ByVal sender As System.Object, ByVal e As DevComponents.AdvTree.AdvTreeNodeEventArgs)
        Dim pNode As DevComponents.AdvTree.Node = e.Node
        Dim familyNodeLst As New List(Of cl_Family)

        ' The bypass flag is read once per expand and handed unchanged to every getFamInfo call
        ' below, for both folder files and linked families.
        Dim ByPassFileCheck As String = sharedVars.cloudSettings.ByPassFileCheck
        Logger("BypassFileCheck = " & sharedvars.cloudSettings.ByPassFileCheck, True, True)

        If TypeOf (pNode.Tag) Is cl_SubFolder Then
            ' Clearing first means that expanding the same node again rebuilds its children
            ' instead of adding a second set of family nodes.
            CType(pNode.Nodes, CollectionBase).Clear()
            getSubFoldersforSubFolder(pNode)
            Dim subFolder As cl_SubFolder = pNode.Tag
            ' "NoPath" marks a subfolder with no disk location, so only its database-linked
            ' families (queried below) are listed.
            If subFolder.Path <> "NoPath" Then
                Dim di As New IO.DirectoryInfo(subFolder.Path)
                If di.Exists = True Then
                    Dim aryFi As IO.FileInfo() = di.GetFiles
                    Dim fi As IO.FileInfo
                    For Each fi In aryFi
                        ' The extension test is case-insensitive, so "Door.RFA" is picked up;
                        ' other file types in the folder are ignored.
                        If fi.Extension.ToLower = ".rfa" Then
                            Dim fiExtCmt As IO.FileInfo = fi
                            If isFileABackup(fi.Name) = False Then

                                Dim famid As String
                                Dim Catalogname As String = Nothing
                                Dim CatalogPath As String = Nothing
                                ' A Nothing result means the file has no database record yet, so
                                ' it is indexed first; the ID from addFamRFADatatoDB is then used
                                ' in the same way as an existing one.
                                famid = doesfamilyExitinDB(fiExtCmt, Catalogname, CatalogPath)
                                If famid Is Nothing Then
                                    addFamRFADatatoDB(fi, True, True, famid)
                                    For Each result As cl_Family In getFamInfo(famid, ByPassFileCheck)
                                        familyNodeLst.Add(result)
                                    Next
                                Else
                                    For Each result As cl_Family In getFamInfo(famid, ByPassFileCheck)
                                        familyNodeLst.Add(result)
                                    Next
                                End If
                            End If

                        End If
                    Next

                End If
            End If
            Dim sql As String
            ' Adds families linked to this subfolder by ID in the database, in addition to those
            ' on disk. Entries from both sources are appended as found, and nothing here removes
            ' repeats before sorting.
            sql = "SELECT FamilyID FROM SubFolderItems WHERE SubfolderID = @SubfolderID"
            Dim sqlcmd0 As New System.Data.SQLite.SQLiteCommand
            Try
                sqlcmd0.CommandText = sql
                sqlcmd0.CommandType = CommandType.Text
                sqlcmd0.Connection = sharedVars.sqlConnection1
                sqlcmd0.Parameters.AddWithValue("@SubfolderID", subFolder.SubFolderID)
                Dim sqlreader0 As SQLiteDataReader
                sqlreader0 = sqlcmd0.ExecuteReader()
                If sqlreader0.HasRows = True Then
                    Do While sqlreader0.Read
                        For Each result As cl_Family In getFamInfo(sqlreader0.GetString(0), ByPassFileCheck)
                            familyNodeLst.Add(result)
                        Next
                    Loop
                End If
            Catch ex As Exception
                ' A failed query is only logged, so the families already collected from disk are
                ' still shown.
                Logger("Linked families query failed: " & ex.Message, True, True)
            End Try
            familyNodeLst = sortFamNodeList(familyNodeLst)
            ' The sorted list is kept for other code on the form, and it matches the order in
            ' which nodes are added below.
            currentTabfamNodeLst = familyNodeLst
            For Each fam As cl_Family In familyNodeLst
                Dim famNode As New DevComponents.AdvTree.Node
                ' Replace removes every ".rfa" in the name, not only a trailing one.
                famNode.Text = fam.FamilyName.Replace(".rfa", "")
                famNode.Tag = fam
                famNode.Tooltip = fam.FamilyPath & " : " & fam.ObjectType

                ' The three display flags are stored as text and compared with "True" below. If
                ' the Settings table is empty they stay "" and no badges are drawn.
                sql = "SELECT ShowRevitVerIcon, ShowLiveIcon, ShowRefreshIcon FROM Settings"
                Dim sqlcmd3 As New System.Data.SQLite.SQLiteCommand
                sqlcmd3.CommandText = sql
                sqlcmd3.CommandType = CommandType.Text
                sqlcmd3.Connection = sharedVars.sqlConnection1
                Dim sqlreader3 As SQLiteDataReader
                sqlreader3 = sqlcmd3.ExecuteReader()
                Dim revverico As String = ""
                Dim liveico As String = ""
                Dim refreshico As String = ""
                If sqlreader3.HasRows = True Then
                    Do While sqlreader3.Read
                        revverico = sqlreader3.GetString(0)
                        liveico = sqlreader3.GetString(1)
                        refreshico = sqlreader3.GetString(2)
                        ' Only the first Settings row is used.
                        Exit Do
                    Loop
                End If
                sqlreader3.Close()
                sqlcmd3.Dispose()
                ' Scale factor for the badges: it multiplies the 16-pixel badge size, their
                ' offsets and their scaled width. At 1, badges keep their resource size.
                Dim aryicons As Integer = 1

                sql = "SELECT Image, Status FROM Family WHERE FamilyID = @FamilyID"
                Dim sqlcmd2 As New System.Data.SQLite.SQLiteCommand
                sqlcmd2.CommandText = sql
                sqlcmd2.CommandType = CommandType.Text
                sqlcmd2.Connection = sharedVars.sqlConnection1
                sqlcmd2.Parameters.AddWithValue("@FamilyID", fam.FamilyGUID)
                Dim sqlreader2 As IDataReader
                sqlreader2 = sqlcmd2.ExecuteReader()
                ' One row is expected per FamilyID. If several exist, each builds a bitmap and the
                ' last one assigned becomes the node image.
                Do While sqlreader2.Read
                    Dim img As System.Drawing.Image
                    Dim famImgByte As Byte() = sqlreader2.Item(0)
                    img = ByteToImage(famImgByte)
                    img = bitmapScaleByWidth(img, fbIconSize)
                    Dim icoPosx As Integer = 0
                    ' Badges sit on the bottom strip of the thumbnail. For example, a thumbnail 64
                    ' pixels high after scaling puts them at y = 64 - 16 = 48.
                    Dim icoPosy As Integer = img.Height - ((16 * aryicons))
                    Dim bmpFam As New System.Drawing.Bitmap(img)
                    img.Dispose()
                    ' Badges are drawn only when the family's path ends in .rfa. Other entries
                    ' keep the plain thumbnail.
                    If fam.FamilyPathName.ToLower.EndsWith(".rfa") Then
                        Dim bmpGraphic As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmpFam)
                        If revverico = "True" Then
                            Dim bmpRVico As New Bitmap(My.Resources.RFAIcon)
                            ' Version strings from "2013" to "2018" get their own badge. Any other
                            ' value, including empty, falls back to the generic RFAIcon.
                            If fam.FamilyVer = "2013" Then
                                bmpRVico = New Bitmap(My.Resources.RFAIcon13)
                            ElseIf fam.FamilyVer = "2014" Then
                                bmpRVico = New Bitmap(My.Resources.RFAIcon14)
                            ElseIf fam.FamilyVer = "2015" Then
                                bmpRVico = New Bitmap(My.Resources.RFAIcon15)
                            ElseIf fam.FamilyVer = "2016" Then
                                bmpRVico = New Bitmap(My.Resources.RFAIcon16)
                            ElseIf fam.FamilyVer = "2017" Then
                                bmpRVico = New Bitmap(My.Resources.RFAIcon17)
                            ElseIf fam.FamilyVer = "2018" Then
                                bmpRVico = New Bitmap(My.Resources.RFAIcon18)
                            Else
                                bmpRVico = New Bitmap(My.Resources.RFAIcon)
                            End If
                            bmpRVico = bitmapScaleByWidth(bmpRVico, bmpRVico.Width * aryicons)
                            bmpGraphic.DrawImage(bmpRVico, icoPosx, icoPosy)
                            bmpRVico.Dispose()
                        End If
                        bmpGraphic.Dispose()
                        If liveico = "True" Then
                            If fam.FamilyIsLive = True Then
                                ' The live badge goes to the right of the version badge's 16-pixel
                                ' slot, at x = 16.
                                icoPosx = 16 * aryicons
                                Dim bmpLivePrev As System.Drawing.Bitmap = bmpFam
                                ' Each overlay draws onto a new copy of the current bitmap, and
                                ' the previous one is then disposed so only the newest copy is
                                ' kept.
                                bmpFam = New Bitmap(bmpFam)
                                bmpLivePrev.Dispose()
                                Dim bmpLiveGraphic As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmpFam)
                                Dim bmpLiveico As New Bitmap(My.Resources.power_lightning)

                                bmpLiveico = bitmapScaleByWidth(bmpLiveico, bmpLiveico.Width * aryicons)
                                bmpLiveGraphic.DrawImage(bmpLiveico, icoPosx, icoPosy)
                                bmpLiveGraphic.Dispose()
                                bmpLiveico.Dispose()
                            End If


                        End If
                        If refreshico = "True" Then
                            ' The Status column of the Family row controls this: any status other
                            ' than "Indexed" shows the sync badge.
                            If sqlreader2.Item(1).ToString <> "Indexed" Then
                                ' The sync badge is placed 18 pixels to the right of the previous
                                ' position. That is x = 34 after a live badge, and x = 18 when no
                                ' live badge was drawn.
                                icoPosx = icoPosx + (18 * aryicons)
                                Dim bmpSyncPrev As System.Drawing.Bitmap = bmpFam
                                bmpFam = New Bitmap(bmpFam)
                                bmpSyncPrev.Dispose()
                                Dim bmpsyncGraphic As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmpFam)
                                Dim bmpsyncico As New Bitmap(My.Resources._061_sync)

                                bmpsyncico = bitmapScaleByWidth(bmpsyncico, bmpsyncico.Width * aryicons)
                                bmpsyncGraphic.DrawImage(bmpsyncico, icoPosx, icoPosy)
                                bmpsyncGraphic.Dispose()
                                bmpsyncico.Dispose()
                            End If
                        End If
                    End If


                    ' The finished composite replaces the node image. If the query returns no row,
                    ' the node gets no image.
                    famNode.Image = bmpFam
                Loop
                sqlreader2.Close()
                sqlcmd2.Dispose()

                ' Only plain families get type children. Other object types are handled in the
                ' Else branch below.
                If fam.ObjectType = "Family" Then

                    sql = "SELECT TypeName, TypeID FROM FamilyTypes WHERE FamilyID = @FamilyID ORDER BY TypeName"
                    Dim sqlcmd4 As New System.Data.SQLite.SQLiteCommand
                    sqlcmd4.CommandText = sql
                    sqlcmd4.CommandType = CommandType.Text
                    sqlcmd4.Connection = sharedVars.sqlConnection1
                    sqlcmd4.Parameters.AddWithValue("@FamilyID", fam.FamilyGUID)
                    Dim sqlreader4 As SQLiteDataReader
                    sqlreader4 = sqlcmd4.ExecuteReader()
                    Dim rowCounter As Integer = 0
                    Dim famTLst As New List(Of cl_FamTypes)
                    ' When a catalog file exists it takes priority, and the FamilyTypes rows are
                    ' ignored even if present.
                    If System.IO.File.Exists(fam.FamilyCatalogPathName) = True Then
                        Try
                            If File.Exists(fam.FamilyCatalogPathName) = True Then
                                Using sReader As New System.IO.StreamReader(fam.FamilyCatalogPathName)
                                    Dim counter As Integer = 0
                                    Do While sReader.Peek <> -1

                                        Dim row As String = sReader.ReadLine()
                                        ' The first line of the catalog is treated as a header and
                                        ' skipped. Every later line counts as one type.
                                        If counter = 0 Then
                                            counter = counter + 1
                                        Else
                                            Dim rowary() As String
                                            ' The type name is the text before the first comma, so
                                            ' a quoted name that contains a comma is cut at that
                                            ' comma.
                                            rowary = Split(row, ",")
                                            rowCounter = rowCounter + 1
                                            Dim famTypeNode As New DevComponents.AdvTree.Node
                                            Dim aFam As cl_Family = fam
                                            famTypeNode.Text = removeDoubleDoubleQuotesinTypeName(rowary(0))
                                            aFam.FamilyHasMultipleTypes = True
                                            aFam.ObjectType = "FamilyType"
                                            famTypeNode.Tag = aFam
                                            famNode.Nodes.Add(famTypeNode)
                                        End If
                                    Loop
                                End Using
                            End If
                        Catch ex As Exception

                        End Try

                    Else
                        ' Without a catalog, types come from the database. Each child node also
                        ' carries the type's TypeID in FamilyTypeGUID.
                        If sqlreader4.HasRows = True Then

                            Do While sqlreader4.Read
                                rowCounter = rowCounter + 1
                                Dim famT As New cl_FamTypes
                                famT.Name = sqlreader4.GetString(0)
                                famT.FamTypeGUID = sqlreader4.GetString(1)
                                famT.FamHasMultiTypes = True
                                famT.ObjectType = "FamilyType"
                                famTLst.Add(famT)
                            Loop
                            ' Rows arrive ordered by TypeName and are then reordered by
                            ' sortFamTypeLst before the nodes are created.
                            famTLst = sortFamTypeLst(famTLst)
                            For Each ft As cl_FamTypes In famTLst
                                Dim famTypeNode As New DevComponents.AdvTree.Node
                                Dim aFam As cl_Family = fam
                                famTypeNode.Text = ft.Name
                                aFam.FamilyTypeGUID = ft.FamTypeGUID
                                aFam.FamilyHasMultipleTypes = True
                                aFam.ObjectType = "FamilyType"
                                famTypeNode.Tag = aFam
                                famNode.Nodes.Add(famTypeNode)
                            Next
                        Else
                            ' Runs only when there is no catalog and no FamilyTypes row. It
                            ' repeats the catalog read without the name cleanup.
                            Try
                                If File.Exists(fam.FamilyCatalogPathName) = True Then
                                    Dim sReader As New System.IO.StreamReader(fam.FamilyCatalogPathName)
                                    Dim counter As Integer = 0
                                    Do While sReader.Peek <> -1
                                        Dim row As String = sReader.ReadLine()
                                        If counter = 0 Then
                                            counter = counter + 1
                                        Else
                                            Dim rowary() As String
                                            rowary = Split(row, ",")
                                            rowCounter = rowCounter + 1
                                            Dim famTypeNode As New DevComponents.AdvTree.Node
                                            Dim aFam As cl_Family = fam
                                            famTypeNode.Text = rowary(0)
                                            aFam.FamilyHasMultipleTypes = True
                                            aFam.ObjectType = "FamilyType"
                                            famTypeNode.Tag = aFam
                                            famNode.Nodes.Add(famTypeNode)
                                        End If
                                    Loop
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                    sqlreader4.Close()
                    sqlcmd4.Dispose()
                    ' A single type gives no children. For example, a catalog with a header plus
                    ' one row gives rowCounter 1, so the children are cleared, while a header plus
                    ' two rows keeps both.
                    If rowCounter < 2 Then
                        CType(famNode.Nodes, CollectionBase).Clear()
                    End If
                Else
                    ' Non-family entries stay usable only under a Pro licence. Otherwise the node
                    ' is shown but disabled.
                    If sharedVars.FBLicInfo.IsItPro Then
                    Else
                        famNode.Enabled = False
                    End If

                End If
                ' Each family node is added directly under the expanded subfolder node, in the
                ' sorted order.
                pNode.Nodes.Add(famNode)
            Next
        Else
            ' Nodes that are not subfolders are left exactly as the tree already has them.
            Return
        End If
    End Sub

End Class
