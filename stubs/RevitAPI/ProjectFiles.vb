' Stand-in for Autodesk.Revit.DB (see Attributes.vb): what a project file (.rvt) opened by the
' stand-in holds. Revit's model streams can't be read here, so a project file made for tries is a
' compound file whose "Elements" stream names its elements, one a line, as kind|name|category|family:
' a system family type (ElementType or WallType, with its category and family name), a view
' (Schedule, Legend, DraftingView) or a group (ModelGroup, DetailGroup).
Imports System.IO

Namespace Autodesk.Revit.DB

    Partial Public Class Document
        ''' <summary>Adds the elements named in the file's "Elements" stream (none when it has no such stream).</summary>
        Friend Sub ReadElements()
            Dim text As String
            Try
                Using root = OpenMcdf.RootStorage.OpenRead(PathName), s = root.OpenStream("Elements"), r As New StreamReader(s)
                    text = r.ReadToEnd()
                End Using
            Catch ex As Exception
                Return
            End Try
            Dim categories As New Dictionary(Of String, Category)
            For Each line In text.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim f = line.Split("|"c)
                Dim name = f(1)
                Select Case f(0)
                    Case "ElementType", "WallType"
                        If Not categories.ContainsKey(f(2)) Then categories(f(2)) = New Category With {.Name = f(2), .Id = New ElementId(-3000000 - categories.Count)}
                        Dim t As ElementType = If(f(0) = "WallType", New WallType(), New ElementType())
                        t.Name = name
                        t.Category = categories(f(2))
                        ' The type's family name (Revit's ALL_MODEL_FAMILY_NAME), which marks a system family type.
                        t.Parameters(-1140422) = New Parameter With {.Value = If(f.Length > 3, f(3), f(2))}
                        Add(t)
                    Case "Schedule", "Legend", "DraftingView"
                        Add(New View With {.Name = name, .ViewType = CType([Enum].Parse(GetType(ViewType), f(0)), ViewType)})
                    Case "ModelGroup", "DetailGroup"
                        Dim cat = If(f(0) = "ModelGroup", BuiltInCategory.OST_IOSModelGroups, BuiltInCategory.OST_IOSDetailGroups)
                        Add(New Group With {.Name = name, .Category = New Category With {.Name = f(0), .Id = New ElementId(cat)}})
                End Select
            Next
        End Sub
    End Class

End Namespace
