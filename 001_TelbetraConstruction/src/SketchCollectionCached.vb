' Holds sketches of one sketch type in two parts: keys queued for loading and sketches already
' fetched. Queued keys count toward Count, Keys and ContainsKey. Every read that needs values
' (Values, CopyTo, enumeration, TryGetValue and the indexer) first calls Reload, which fetches all
' queued keys in one GetSketchService call and moves the returned sketches into the dictionary.
' Caller keys are trimmed on every path, and a key is not queued while already present in either
' part.
Imports Telbetra.Construction.Gateways.Technic3D.Cad
Imports Telbetra.Construction.Gateways.Technic3D
Imports Telbetra.Construction.Services.Outgoing

''' <summary>
''' Cache Conatiner for Sketch Objects allowing adding Key which will not be accessible 
''' but forces reload if accessed via GetValue or ICollection
''' </summary>
Public NotInheritable Class SketchCollectionCached
    Implements ISketchCollection

    ''' <summary>
    ''' Fetched sketches, keyed by the key each returned sketch carries.
    ''' </summary>
    Private m_Cache As Dictionary(Of String, SketchOut)
    ''' <summary>
    ''' Trimmed keys waiting for the next Reload; a key leaves here through Reload, Remove, Clear,
    ''' or when a value is added for it.
    ''' </summary>
    Private m_PreCache As HashSet(Of String)
    Private m_SketchType As String

    Private ReadOnly Property Cache As Dictionary(Of String, SketchOut)
        Get
            Return m_Cache
        End Get
    End Property

    Private ReadOnly Property PreCache As HashSet(Of String)
        Get
            Return m_PreCache
        End Get
    End Property

    ''' <summary>
    ''' Passed to GetSketchService on each Reload; changing it does not touch sketches already
    ''' fetched.
    ''' </summary>
    Public Property SketchType As String
        Get
            Return m_SketchType
        End Get
        Set(ByVal value As String)
            m_SketchType = value
        End Set
    End Property

    ''' <summary>
    ''' Leerer Cache für die Skizzenart psSketchType (P, T, Z).
    ''' </summary>
    Public Sub New(ByVal psSketchType As String)
        m_Cache = New Dictionary(Of String, SketchOut)
        m_PreCache = New HashSet(Of String)
        m_SketchType = psSketchType
    End Sub

    Public ReadOnly Property Count As Integer Implements ICollection(Of KeyValuePair(Of String, SketchOut)).Count
        Get
            ' Pending keys are counted even though their sketches are not loaded yet.
            Return PreCache.Count + Cache.Count
        End Get
    End Property

    Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of KeyValuePair(Of String, SketchOut)).IsReadOnly
        Get
            Return False
        End Get
    End Property

    Public Property Item(ByVal key As String) As SketchOut Implements IDictionary(Of String, SketchOut).Item
        Get
            ' Returns Nothing rather than throwing when the key is unknown or the fetch fails.
            If key Is Nothing Then Throw New ArgumentNullException("key")

            Dim Sketch As SketchOut = Nothing
            Me.TryGetValue(key, Sketch)

            Return Sketch
        End Get
        Set(ByVal value As SketchOut)
            ' Setting overwrites an existing entry instead of failing on a duplicate key.
            Me.Add(key, value)
        End Set
    End Property

    Public ReadOnly Property Keys As ICollection(Of String) Implements IDictionary(Of String, SketchOut).Keys
        Get
            ' Returns a new snapshot list, pending keys first, without loading anything.
            Dim keyList As New List(Of String)(Me.Count)

            keyList.AddRange(Me.PreCache)
            keyList.AddRange(Me.Cache.Keys)

            Return keyList

        End Get
    End Property

    Public ReadOnly Property Values As ICollection(Of SketchOut) Implements IDictionary(Of String, SketchOut).Values
        Get
            '' Force using Cache
            Me.Reload()

            ' Returns the dictionary's live value collection after pending keys are loaded.
            Return Me.Cache.Values

        End Get
    End Property

    Public Sub Add(ByVal item As KeyValuePair(Of String, SketchOut)) Implements ICollection(Of KeyValuePair(Of String, SketchOut)).Add
        Me.Add(item.Key, item.Value)
    End Sub
    Public Sub Add(ByVal key As String, ByVal value As SketchOut) Implements IDictionary(Of String, SketchOut).Add
        If value Is Nothing Then Throw New ArgumentNullException("value")

        Dim ObjKey As String = Trim(key)

        ' A Nothing, empty or all-blank key trims to empty and is ignored without an error.
        If Not String.IsNullOrEmpty(ObjKey) Then
            'Remove key from PreCache if present
            Me.PreCache.Remove(ObjKey)

            'Override key with desired Value in Cache
            Me.Cache(ObjKey) = value
        End If

    End Sub
    Public Sub Add(ByVal key As String) Implements ISketchCollection.Add
        Me.Add(New String() {key})
    End Sub
    Public Sub Add(ByVal keys As IEnumerable(Of String)) Implements ISketchCollection.Add
        If keys Is Nothing Then Throw New ArgumentNullException("keys")

        ' Copied first so that RemoveAll does not change the caller's sequence.
        Dim pKeys As New List(Of String)(keys)

        'Removes unwanted keys!
        pKeys.RemoveAll(AddressOf Me.OmitKey)

        ' Duplicates within keys itself survive OmitKey but collapse in the HashSet.
        For Each key As String In pKeys
            Me.PreCache.Add(Trim(key))
        Next
    End Sub
    ''' <summary>
    ''' True for blank keys and for keys already pending or fetched, so they are not queued again.
    ''' </summary>
    Private Function OmitKey(ByVal key As String) As Boolean
        Dim Result As Boolean = False

        Dim ObjKey As String = Trim(key)

        If String.IsNullOrEmpty(ObjKey) Then
            Result = True
        ElseIf Me.PreCache.Contains(ObjKey) Or Me.Cache.ContainsKey(ObjKey) Then
            Result = True
        End If

        Return Result

    End Function

    Public Sub Reload() Implements ISketchCollection.Reload
        ' A static local in an instance method is kept per instance, so a Reload reached again
        ' while a fetch on this instance is running returns at once instead of fetching twice.
        Static mrReadActive As Boolean = False

        If Not mrReadActive Then
            mrReadActive = True
            ' Any failure is passed on to the caller and PreCache is left untouched, so the same
            ' keys are fetched again on the next read.
            Try
                If (Me.PreCache.Count > 0) Then
                    ' One service call loads every pending key; each returned sketch is stored
                    ' under its own Key, replacing any older entry.
                    For Each Sk As SketchOut In Telbetra.Construction.Services.Outgoing.GetSketchService.Execute(Me.SketchType, Nothing, Me.PreCache).GetSketches
                        Me.Cache(Sk.Key) = Sk
                    Next
                    ' Keys the service returned no sketch for are dropped here, so a later read
                    ' does not retry them.
                    Me.PreCache.Clear()
                End If
            Finally
                mrReadActive = False
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Queues the key only when it is not fetched yet, then loads all pending keys, not just this
    ''' one.
    ''' </summary>
    Private Sub Reload(ByVal key As String)
        Dim ObjKey As String = Trim(key)
        If Not Me.Cache.ContainsKey(ObjKey) Then
            '' Force loading: Precache
            Me.Add(ObjKey)
            '' Force using Cache
            Me.Reload()
        End If
    End Sub
    Public Sub Clear() Implements ICollection(Of KeyValuePair(Of String, SketchOut)).Clear
        Me.PreCache.Clear()
        Me.Cache.Clear()
    End Sub

    Public Function Contains(ByVal item As KeyValuePair(Of String, SketchOut)) As Boolean Implements ICollection(Of KeyValuePair(Of String, SketchOut)).Contains
        Return Me.ContainsKey(item.Key)
    End Function
    Public Function ContainsKey(ByVal key As String) As Boolean Implements IDictionary(Of String, SketchOut).ContainsKey
        ' Does not load anything: a pending key reports True even if the service later returns no
        ' sketch for it.
        Dim ObjKey As String = Trim(key)

        'Account for entries which have not been assigned for live (exist in PreCache)
        Return Me.PreCache.Contains(ObjKey) Or Me.Cache.ContainsKey(ObjKey)
    End Function

    Public Sub CopyTo(ByVal array() As KeyValuePair(Of String, SketchOut), ByVal arrayIndex As Integer) Implements ICollection(Of KeyValuePair(Of String, SketchOut)).CopyTo
        Me.Reload() 'Force using Cache
        DirectCast(Me.Cache, ICollection(Of KeyValuePair(Of String, SketchOut))).CopyTo(array, arrayIndex)
    End Sub

    Public Function GetEnumerator() As IEnumerator(Of KeyValuePair(Of String, SketchOut)) Implements IEnumerable(Of KeyValuePair(Of String, SketchOut)).GetEnumerator
        Me.Reload() 'Force using Cache
        Return Me.Cache.GetEnumerator()
    End Function
    Public Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Me.Reload() 'Force using Cache
        Return Me.Cache.GetEnumerator()
    End Function

    ''' <summary>
    ''' Only the key is compared; the pair's value is ignored.
    ''' </summary>
    Public Function Remove(ByVal item As KeyValuePair(Of String, SketchOut)) As Boolean Implements ICollection(Of KeyValuePair(Of String, SketchOut)).Remove
        Dim ObjKey As String = Trim(item.Key)
        Dim ObjRemove As Boolean = False

        ' Or rather than OrElse, so both sets are tried; the result is True if either held the
        ' key.
        If Me.PreCache.Remove(ObjKey) Or Me.Cache.Remove(ObjKey) Then
            ObjRemove = True
        End If

        Return ObjRemove
    End Function
    Public Function Remove(ByVal key As String) As Boolean Implements IDictionary(Of String, SketchOut).Remove
        Dim ObjKey As String = Trim(key)
        Dim ObjRemove As Boolean = False

        If Me.PreCache.Remove(ObjKey) Or Me.Cache.Remove(ObjKey) Then
            ObjRemove = True
        End If

        Return ObjRemove
    End Function

    ''' <summary>
    ''' Any exception from loading is swallowed and reported as False, and value is then left as the
    ''' caller passed it.
    ''' </summary>
    Public Function TryGetValue(ByVal key As String, ByRef value As SketchOut) As Boolean Implements IDictionary(Of String, SketchOut).TryGetValue
        Dim hasValue As Boolean = False
        Try
            Reload(key)
            hasValue = Cache.TryGetValue(Trim(key), value)
        Catch
            hasValue = False
        End Try
        Return hasValue
    End Function
End Class
