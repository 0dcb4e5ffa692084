Imports System.ComponentModel

Partial Public Class dbCollection
    Inherits System.Collections.CollectionBase
    Implements IBindingList, IComponent

    ''' <summary>
    ''' Type that AddNew instantiates; when it is Nothing, AddNew adds nothing and returns Nothing.
    ''' </summary>
    Private m_Tipo As System.Type

    ''' <summary>
    ''' Raised by Add, Insert, Remove and the Item setter; changes made through inherited members
    ''' such as RemoveAt or Clear raise no event.
    ''' </summary>
    Public Event ListChanged As ListChangedEventHandler Implements IBindingList.ListChanged
    Public Event Disposed As EventHandler Implements IComponent.Disposed

    Public Sub New(ByVal T As System.Type)
        m_Tipo = T
    End Sub

    ''' <summary>
    ''' Returns the new position boxed as Object, and the ItemAdded event carries that same
    ''' position.
    ''' </summary>
    Public Function Add(ByVal Valor As Object) As Object
        Dim Indice As Integer = List.Add(Valor)
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemAdded, Indice))
        Return Indice
    End Function

    Default Public Property Item(ByVal I As Integer) As Object
        Get
            Return List(I)
        End Get
        Set(ByVal Value As Object)
            List(I) = Value
            RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemChanged, I))
        End Set
    End Property

    Public Function Contains(ByVal value As Object) As Boolean
        Return List.Contains(value)
    End Function

    Public Function IndexOf(ByVal value As Object) As Integer
        Return List.IndexOf(value)
    End Function

    Public Sub Insert(ByVal index As Integer, ByVal value As Object)
        List.Insert(index, value)
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemAdded, index))
    End Sub

    Public Sub Remove(ByVal value As Object)
        ' The position is read before removal because it no longer exists afterwards. A value not
        ' in the list makes the base List.Remove throw ArgumentException, so no event is raised.
        Dim Indice As Integer = List.IndexOf(value)
        List.Remove(value)
        RaiseEvent ListChanged(Me, New ListChangedEventArgs(ListChangedType.ItemDeleted, Indice))
    End Sub

#Region " IBindingList "
    ''' <summary>
    ''' No index is kept, so AddIndex and RemoveIndex do nothing.
    ''' </summary>
    Public Sub AddIndex(ByVal [property] As PropertyDescriptor) Implements IBindingList.AddIndex
    End Sub

    ''' <summary>
    ''' Activator.CreateInstance needs a public parameterless constructor on the type, and the
    ''' result is what Add returns, the new item's position.
    ''' </summary>
    Public Function AddNew() As Object Implements IBindingList.AddNew
        If Not m_Tipo Is Nothing Then
            Return Add(Activator.CreateInstance(m_Tipo))
        Else
            Return Nothing
        End If
    End Function

    Public ReadOnly Property AllowEdit() As Boolean Implements IBindingList.AllowEdit
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property AllowNew() As Boolean Implements IBindingList.AllowNew
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property AllowRemove() As Boolean Implements IBindingList.AllowRemove
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' No sorting is done, so ApplySort and RemoveSort do nothing.
    ''' </summary>
    Public Sub ApplySort(ByVal [property] As PropertyDescriptor, ByVal direction As ListSortDirection) Implements IBindingList.ApplySort
    End Sub

    ''' <summary>
    ''' These members have no Return statement, so they yield their type's default: Find gives 0,
    ''' IsSorted, SupportsSearching and SupportsSorting give False, and SortDirection gives
    ''' Ascending.
    ''' </summary>
    Public Function Find(ByVal [property] As PropertyDescriptor, ByVal key As Object) As Integer Implements IBindingList.Find
    End Function

    Public ReadOnly Property IsSorted() As Boolean Implements IBindingList.IsSorted
        Get
        End Get
    End Property

    Public Sub RemoveIndex(ByVal [property] As PropertyDescriptor) Implements IBindingList.RemoveIndex
    End Sub

    Public Sub RemoveSort() Implements IBindingList.RemoveSort
    End Sub

    Public ReadOnly Property SortDirection() As ListSortDirection Implements IBindingList.SortDirection
        Get
        End Get
    End Property

    Public ReadOnly Property SortProperty() As PropertyDescriptor Implements IBindingList.SortProperty
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Reported as True because Add, Insert, Remove and the Item setter raise ListChanged.
    ''' </summary>
    Public ReadOnly Property SupportsChangeNotification() As Boolean Implements IBindingList.SupportsChangeNotification
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsSearching() As Boolean Implements IBindingList.SupportsSearching
        Get
        End Get
    End Property

    Public ReadOnly Property SupportsSorting() As Boolean Implements IBindingList.SupportsSorting
        Get
        End Get
    End Property
#End Region

#Region " IComponent "
    ''' <summary>
    ''' No container is tracked: Site always reads Nothing, and assigned values are discarded.
    ''' </summary>
    Public Property Site() As ISite Implements IComponent.Site
        Get
            Return Nothing
        End Get
        Set(ByVal Value As ISite)
        End Set
    End Property

    ''' <summary>
    ''' Releases nothing and never raises Disposed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
#End Region

End Class
