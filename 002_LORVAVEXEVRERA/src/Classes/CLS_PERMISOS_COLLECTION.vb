' Keeps an ordered list of permission sets, one per system, for a position or a user. The shared
' builders ask CLS_SISTEMA for the system rows and load a set for each ID, so list order follows
' that table. GetIndexByID_ then finds the set for a system by comparing each set's Sistema with
' the id.
Namespace Classes

Public Class CLS_PERMISOS_COLLECTION
    Implements ICollection


    ''' <summary>
    ''' Untyped list. The indexer casts on read, so an item of another type added through
    ''' ICollection paths would fail there.
    ''' </summary>
    Private _ITEMS As ArrayList

    Public Sub New()
        _ITEMS = New ArrayList()
    End Sub

    Default Public Property Item(ByVal index As Integer) As CLS_PERMISOS
        Get
            Return DirectCast(_ITEMS(index), CLS_PERMISOS)
        End Get
        Set(ByVal value As CLS_PERMISOS)
            _ITEMS(index) = value
        End Set
    End Property

    Public ReadOnly Property Count() As Integer Implements ICollection.Count
        Get
            Return _ITEMS.Count
        End Get
    End Property

    Public ReadOnly Property IsSynchronized() As Boolean Implements ICollection.IsSynchronized
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Locking would use the collection itself; no internal locking is done, as IsSynchronized
    ''' reports.
    ''' </summary>
    Public ReadOnly Property SyncRoot() As Object Implements ICollection.SyncRoot
        Get
            Return Me
        End Get
    End Property


    Public Sub Add(ByVal mPERMISOS As CLS_PERMISOS)
        _ITEMS.Add(mPERMISOS)
    End Sub

    Public Sub Remove(ByVal mPERMISOS As CLS_PERMISOS)
        _ITEMS.Remove(mPERMISOS)
    End Sub

    Public Sub RemoveAt(ByVal index As Integer)
        _ITEMS.RemoveAt(index)
    End Sub

    Public Sub Clear()
        _ITEMS.Clear()
    End Sub


    Public Function IndexOf(ByVal mPERMISOS As CLS_PERMISOS) As Integer
        Return _ITEMS.IndexOf(mPERMISOS)
    End Function

    ''' <summary>
    ''' Copies in list order starting at index. An array that is too short raises from SetValue
    ''' partway through, with the earlier elements already written.
    ''' </summary>
    Public Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements ICollection.CopyTo
        For Each o As Object In _ITEMS
            array.SetValue(o, index)
            index += 1
        Next
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _ITEMS.GetEnumerator()
    End Function


    ''' <summary>
    ''' Linear search returning the first set whose Sistema equals nID. It returns -1 when none
    ''' matches or when a comparison throws, for example on a Sistema that is not numeric.
    ''' </summary>
    Public Function GetIndexByID_(ByVal nID As Integer) As Integer
        Dim nIndex As Integer = -1
        Try
            Dim tmpoSISTEMA As CLS_PERMISOS
            For I As Integer = 0 To _ITEMS.Count - 1 Step 1
                tmpoSISTEMA = _ITEMS(I)
                If tmpoSISTEMA.Sistema = nID Then
                    nIndex = I
                    Return nIndex
                End If
            Next
            Return nIndex
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Adds one entry per row from GetAllSistemas_, even for systems where the position has no
    ''' flags. Any error falls into the empty Catch, so the function returns Nothing.
    ''' </summary>
    Public Shared Function GetPuestoPermisosCollection_(ByVal nIdPuesto As Integer) As CLS_PERMISOS_COLLECTION

        Dim mPermissions As CLS_PERMISOS

        Try
            Dim mPERMITS As New CLS_PERMISOS_COLLECTION
            Dim mSistemas As DataTable = CLS_SISTEMA.GetAllSistemas_()

            If mSistemas IsNot Nothing Then
                For Each rowtmp As DataRow In mSistemas.Rows
                    ' The row's ID becomes the system id, which GetPermisos_ stores as Sistema.
                    mPermissions = CLS_PERMISOS.GetPermisosByPuestoAndSystem_(rowtmp("ID") , nIdPuesto)
                    mPERMITS.Add(mPermissions)
                Next
            End If

            Return mPERMITS
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Same build as for a position, but it reads the user's flags; an error again makes the result
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetUserPermisosCollection_(ByVal nIdUser As Integer) As CLS_PERMISOS_COLLECTION

        Dim mPermissions As CLS_PERMISOS

        Try
            Dim mSistemas As DataTable = CLS_SISTEMA.GetAllSistemas_()
            Dim mPERMITS As New CLS_PERMISOS_COLLECTION

            If mSistemas IsNot Nothing Then

                For Each rowtmp As DataRow In mSistemas.Rows
                    mPermissions = CLS_PERMISOS.GetPermisosByUserAndSystem_(rowtmp("ID") , nIdUser)
                    mPERMITS.Add(mPermissions)

                Next
            End If
            Return mPERMITS

        Catch
        End Try
    End Function
End Class
End Namespace
