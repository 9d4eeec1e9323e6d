' Stand-in for families, transactions and copying in Autodesk.Revit.DB (see Attributes.vb): loading a
' family file puts a Family named after the file, with one FamilySymbol of that name, into the document.
Namespace Autodesk.Revit.DB

    Partial Public Class Family
        Inherits Element
        Public Property FamilyPath As String = ""
        Friend ReadOnly SymbolIds As New List(Of ElementId)
        Public Function GetFamilySymbolIds() As ISet(Of ElementId)
            Return New HashSet(Of ElementId)(SymbolIds)
        End Function
    End Class

    Partial Public Class FamilySymbol
        Public Property Family As Family
        Public Property IsActive As Boolean
        ''' <summary>
        ''' Sets the flag without needing a transaction; in Revit, Activate changes the document and
        ''' so must run inside a started transaction.
        ''' </summary>
        Public Sub Activate()
            IsActive = True
        End Sub
    End Class

    Public Enum FamilySource
        Family
        Project
    End Enum

    Public Interface IFamilyLoadOptions
        Function OnFamilyFound(familyInUse As Boolean, ByRef overwriteParameterValues As Boolean) As Boolean
        Function OnSharedFamilyFound(sharedFamily As Family, familyInUse As Boolean, ByRef source As FamilySource, ByRef overwriteParameterValues As Boolean) As Boolean
    End Interface

    Partial Public Class Document
        ''' <summary>
        ''' Needs no open transaction here and removes only the element and, for a family, its
        ''' symbols. Revit refuses to delete outside a transaction and also deletes every element
        ''' that depends on the one removed, such as instances.
        ''' </summary>
        Public Function Delete(id As ElementId) As ICollection(Of ElementId)
            Dim el = GetElement(id)
            Dim gone As New List(Of ElementId)
            If el IsNot Nothing Then
                Elements.Remove(el)
                gone.Add(id)
                If TypeOf el Is Family Then
                    For Each sid In DirectCast(el, Family).SymbolIds
                        Elements.RemoveAll(Function(e) e.Id = sid)
                        gone.Add(sid)
                    Next
                End If
            End If
            Return gone
        End Function

        ''' <summary>Loads the family file into the document (inside a started transaction). A family of the
        ''' same name already loaded is reloaded only when the options say so; then the answer is False.</summary>
        Public Function LoadFamily(filename As String, familyLoadOptions As IFamilyLoadOptions, ByRef family As Family) As Boolean
            CheckModifiable()
            If Not IO.File.Exists(filename) Then Throw New ArgumentException("The family file does not exist: " & filename)
            Dim name = IO.Path.GetFileNameWithoutExtension(filename)
            Dim existing = Elements.OfType(Of Family)().FirstOrDefault(Function(f) f.Name = name)
            If existing IsNot Nothing Then
                family = existing
                Dim overwrite As Boolean = False
                ' familyInUse is always passed as False and the overwriteParameterValues answer is
                ' ignored, so a reload only repoints FamilyPath. Revit tells the handler whether
                ' instances exist and reloads the family's types from the file, overwriting their
                ' parameter values when asked.
                If familyLoadOptions IsNot Nothing AndAlso familyLoadOptions.OnFamilyFound(False, overwrite) Then
                    existing.FamilyPath = filename
                End If
                Return False
            End If
            family = Add(New Family With {.Name = name, .FamilyPath = filename})
            family.SymbolIds.Add(Add(New FamilySymbol With {.Name = name, .Family = family}).Id)
            Return True
        End Function

        Public Function LoadFamily(filename As String, familyLoadOptions As IFamilyLoadOptions) As Boolean
            Dim f As Family = Nothing
            Return LoadFamily(filename, familyLoadOptions, f)
        End Function

        Public Function LoadFamily(filename As String) As Boolean
            Return LoadFamily(filename, Nothing)
        End Function

        ''' <summary>Loads one type of a family file: the family comes in with that symbol.</summary>
        Public Function LoadFamilySymbol(filename As String, symbolName As String, familyLoadOptions As IFamilyLoadOptions, ByRef symbol As FamilySymbol) As Boolean
            Dim fam As Family = Nothing
            LoadFamily(filename, familyLoadOptions, fam)
            ' Any symbol name is accepted and created when absent, whatever types the file holds;
            ' Revit loads only a type that the family file or its type catalog defines.
            symbol = fam.SymbolIds.Select(Function(id) DirectCast(GetElement(id), FamilySymbol)).FirstOrDefault(Function(s) s.Name = symbolName)
            If symbol IsNot Nothing Then Return False
            symbol = Add(New FamilySymbol With {.Name = symbolName, .Family = fam})
            fam.SymbolIds.Add(symbol.Id)
            Return True
        End Function

        Public Function LoadFamilySymbol(filename As String, symbolName As String, ByRef symbol As FamilySymbol) As Boolean
            Return LoadFamilySymbol(filename, symbolName, Nothing, symbol)
        End Function

        ''' <summary>The transaction open on this document, if any.</summary>
        Friend Property OpenTransaction As Transaction

        Private Sub CheckModifiable()
            If OpenTransaction Is Nothing Then Throw New Autodesk.Revit.Exceptions.ModificationOutsideTransactionException("Attempt to modify the model outside of transaction.")
        End Sub
    End Class

    Public Enum TransactionStatus
        Uninitialized
        Started
        RolledBack
        Committed
        Pending
        [Error]
        Proceed
    End Enum

    ''' <summary>A document changes only while a transaction is started; RollBack undoes the elements added.</summary>
    Partial Public Class Transaction
        Implements IDisposable
        Private ReadOnly doc As Document
        Private before As List(Of Element)
        Public Sub New(document As Document, name As String)
            doc = document
            Me.Name = name
        End Sub
        Public Sub New(document As Document)
            Me.New(document, "")
        End Sub
        Public Property Name As String
        Public Function GetName() As String
            Return Name
        End Function
        Public Sub SetName(name As String)
            Me.Name = name
        End Sub
        Public Function GetStatus() As TransactionStatus
            Return status
        End Function
        Private status As TransactionStatus = TransactionStatus.Uninitialized
        Public Function HasStarted() As Boolean
            Return status = TransactionStatus.Started
        End Function
        Public Function HasEnded() As Boolean
            Return status = TransactionStatus.Committed OrElse status = TransactionStatus.RolledBack
        End Function
        Public Function Start() As TransactionStatus
            If doc.OpenTransaction IsNot Nothing Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("A transaction is already open on this document.")
            before = New List(Of Element)(doc.Elements)
            doc.OpenTransaction = Me
            status = TransactionStatus.Started
            Return status
        End Function
        Public Function Start(name As String) As TransactionStatus
            Me.Name = name
            Return Start()
        End Function
        Public Function Commit() As TransactionStatus
            If status <> TransactionStatus.Started Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The transaction has not been started.")
            doc.OpenTransaction = Nothing
            status = TransactionStatus.Committed
            Return status
        End Function
        Public Function RollBack() As TransactionStatus
            If status <> TransactionStatus.Started Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The transaction has not been started.")
            ' Restores only which elements exist; changes made to elements that survive (a name,
            ' FamilyPath, IsActive) stay. Revit's rollback undoes every change made in the
            ' transaction.
            doc.Elements.Clear()
            doc.Elements.AddRange(before)
            doc.OpenTransaction = Nothing
            status = TransactionStatus.RolledBack
            Return status
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
            If status = TransactionStatus.Started Then RollBack()
        End Sub
    End Class

    Public Enum DuplicateTypeAction
        UseDestinationTypes
        Abort
    End Enum

    Partial Public Class DuplicateTypeNamesHandlerArgs
        Public Property TypeIds As ICollection(Of ElementId) = New List(Of ElementId)
    End Class

    Public Interface IDuplicateTypeNamesHandler
        Function OnDuplicateTypeNamesFound(args As DuplicateTypeNamesHandlerArgs) As DuplicateTypeAction
    End Interface

    Partial Public Class CopyPasteOptions
        Public Property DuplicateTypeNamesHandler As IDuplicateTypeNamesHandler
        Public Sub SetDuplicateTypeNamesHandler(handler As IDuplicateTypeNamesHandler)
            DuplicateTypeNamesHandler = handler
        End Sub
    End Class

    Partial Public Class Transform
        Public Shared ReadOnly Property Identity As New Transform()
    End Class

    Partial Public Class ElementTransformUtils
        ''' <summary>Copies elements of one document into another (inside a started transaction). An element
        ''' type whose name the destination already holds goes to the duplicate type names handler.</summary>
        Public Shared Function CopyElements(sourceDocument As Document, elementsToCopy As ICollection(Of ElementId), destinationDocument As Document, transform As Transform, options As CopyPasteOptions) As ICollection(Of ElementId)
            destinationDocument.CheckModifiableFor()
            Dim copied As New List(Of ElementId)
            For Each id In elementsToCopy
                Dim src = sourceDocument.GetElement(id)
                If src Is Nothing Then Continue For
                Dim same = destinationDocument.Elements.FirstOrDefault(Function(e) e.GetType() Is src.GetType() AndAlso e.Name = src.Name)
                If same IsNot Nothing AndAlso TypeOf src Is ElementType Then
                    Dim args As New DuplicateTypeNamesHandlerArgs()
                    args.TypeIds.Add(same.Id)
                    If options IsNot Nothing AndAlso options.DuplicateTypeNamesHandler IsNot Nothing AndAlso
                        options.DuplicateTypeNamesHandler.OnDuplicateTypeNamesFound(args) = DuplicateTypeAction.Abort Then
                        Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The copy was aborted on duplicate type names.")
                    End If
                    copied.Add(same.Id)
                    Continue For
                End If
                ' Makes a bare new element of the same class carrying only its name and category,
                ' and ignores the transform. Revit copies the element with its parameters,
                ' geometry and dependent elements and applies the transform.
                Dim copy = DirectCast(Activator.CreateInstance(src.GetType()), Element)
                copy.Name = src.Name
                copy.Category = src.Category
                copied.Add(destinationDocument.Add(copy).Id)
            Next
            Return copied
        End Function
    End Class

    Partial Public Class Document
        Friend Sub CheckModifiableFor()
            CheckModifiable()
        End Sub
    End Class

End Namespace

Namespace Autodesk.Revit.Exceptions
    Partial Public Class ModificationOutsideTransactionException
        Inherits System.InvalidOperationException
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace

Namespace Autodesk.Revit.DB

    Partial Public Class Element
        ''' <summary>The view that owns the element (view-specific elements), else Nothing.</summary>
        Public Property OwnerViewId As ElementId
    End Class

    ''' <summary>Passes the symbols (types) of one family.</summary>
    Partial Public Class FamilySymbolFilter
        Inherits ElementFilter
        Private ReadOnly familyId As ElementId
        Public Sub New(familyId As ElementId)
            Me.familyId = familyId
        End Sub
        Public Overrides Function PassesFilter(el As Element) As Boolean
            Dim fs = TryCast(el, FamilySymbol)
            Return fs IsNot Nothing AndAlso fs.Family IsNot Nothing AndAlso fs.Family.Id = familyId
        End Function
    End Class

    Partial Public Class FilteredElementCollector
        ''' <summary>The elements owned by one view of the document.</summary>
        Public Sub New(doc As Document, viewId As ElementId)
            Me.doc = doc
            ' Keeps only elements whose OwnerViewId is that view. Revit's view-based collector
            ' returns the elements visible in the view, including model elements that no view
            ' owns.
            filters.Add(Function(e) e.OwnerViewId IsNot Nothing AndAlso e.OwnerViewId = viewId)
        End Sub

        Public Function ToElementIds() As ICollection(Of ElementId)
            Return Me.Select(Function(e) e.Id).ToList()
        End Function
    End Class

End Namespace
