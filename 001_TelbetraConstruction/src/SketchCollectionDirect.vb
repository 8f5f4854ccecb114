' Exposes a set of trimmed sketch keys through the dictionary interfaces of ISketchCollection, but
' fetches each sketch from GetSketchService on every lookup instead of storing it. Keys enter
' through the two ISketchCollection Add overloads, which trim the keys and drop blank or repeated
' ones. ContainsKey, Remove and Count work only on that key set. Item, TryGetValue and Values go
' through Load, which queries the service with the sketch type in SketchType and takes the first
' hit, so each read costs one service call and nothing is cached.
Imports Telbetra.Construction.Gateways.Technic3D
Imports Telbetra.Construction.Services.Outgoing

Public NotInheritable Class SketchCollectionDirect
  Implements ISketchCollection

  ''' <summary>
  ''' Keys are held in trimmed form, and every member that takes a key trims it before touching the
  ''' set, so " a" and "a" name the same entry.
  ''' </summary>
  Private m_Sketches As HashSet(Of String)
  ''' <summary>
  ''' Sketch type passed to the service on each Load; it can only be assigned from inside the class.
  ''' </summary>
  Private m_SketchType As String

  Private ReadOnly Property Sketches As HashSet(Of String)
    Get
      Return m_Sketches
    End Get
  End Property
  Public Property SketchType As String
    Get
      Return m_SketchType
    End Get
    Private Set(value As String)
      m_SketchType = value
    End Set
  End Property
  ''' <summary>
  ''' Counts stored keys, not loaded sketches, so it never calls the service.
  ''' </summary>
  Public ReadOnly Property Count As Integer Implements ICollection(Of KeyValuePair(Of String, Cad.SketchOut)).Count
    Get
      Return Sketches.Count
    End Get
  End Property
  Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of KeyValuePair(Of String, Cad.SketchOut)).IsReadOnly
    Get
      Return False
    End Get
  End Property
  ''' <summary>
  ''' The getter returns Nothing instead of throwing when no sketch is found or the service call
  ''' fails, and it does not check whether the key was ever added.
  ''' </summary>
  Public Property Item(key As String) As Cad.SketchOut Implements IDictionary(Of String, Cad.SketchOut).Item
    Get
      If (key Is Nothing) Then
        Throw New ArgumentNullException(NameOf(key))
      End If

      Dim sketch As Cad.SketchOut = Nothing
      TryGetValue(key, sketch)
      Return sketch
    End Get
    Set(value As Cad.SketchOut)
      Me.Add(key, value)
    End Set
  End Property
  Public ReadOnly Property Keys As ICollection(Of String) Implements IDictionary(Of String, Cad.SketchOut).Keys
    Get
      ' Returns a snapshot copy, so keys added or removed later do not change a list already
      ' handed out.
      Dim result As New List(Of String)(Me.Count)
      result.AddRange(Me.Sketches)
      Return result
    End Get
  End Property
  Public ReadOnly Property Values As ICollection(Of Cad.SketchOut) Implements IDictionary(Of String, Cad.SketchOut).Values
    Get
      ' Loads every key through the service, one call per key; a key with no sketch adds a Nothing
      ' entry at its position.
      Dim result As New List(Of Cad.SketchOut)
      For Each key In Me.Keys
        result.Add(Me.Item(key))
      Next

      Return result
    End Get
  End Property

  Public Sub Add(item As KeyValuePair(Of String, Cad.SketchOut)) Implements ICollection(Of KeyValuePair(Of String, Cad.SketchOut)).Add
    Throw New NotImplementedException
  End Sub
  Public Sub Add(key As String, value As Cad.SketchOut) Implements IDictionary(Of String, Cad.SketchOut).Add
    Throw New NotImplementedException
  End Sub
  Public Sub Add(key As String) Implements ISketchCollection.Add
    Me.Add({key})
  End Sub
  ''' <summary>
  ''' Trim turns Nothing into an empty string, so null keys are dropped just like blank ones.
  ''' </summary>
  Public Sub Add(keys As IEnumerable(Of String)) Implements ISketchCollection.Add
    If (keys Is Nothing) Then
      Throw New ArgumentNullException(NameOf(keys))
    End If

    Dim newKeys As New List(Of String)(keys)
    ' OmitKey checks against the set as it was before this call, so repeats inside one batch pass
    ' the filter and HashSet.Add then ignores them; for example, {" a ", "a", ""} on an empty set
    ' drops "" and stores "a" once.
    newKeys.RemoveAll(AddressOf OmitKey)
    For Each key In newKeys
      Me.Sketches.Add(Trim(key))
    Next
  End Sub
  Private Function OmitKey(key As String) As Boolean
    Dim omit As Boolean = False
    Dim trimmedKey = Trim(key)
    If String.IsNullOrEmpty(trimmedKey) Then
      omit = True
    ElseIf Me.Sketches.Contains(trimmedKey) Then
      omit = True
    End If

    Return omit
  End Function

  ''' <summary>
  ''' Returns Nothing for a blank key without calling the service, and Nothing when the service
  ''' finds no sketch; when several sketches match, only the first is kept.
  ''' </summary>
  Private Function Load(key As String) As Cad.SketchOut
    Dim sketch As Cad.SketchOut = Nothing

    Dim sketchKey = Trim(key)
    If Not String.IsNullOrEmpty(sketchKey) Then
      Dim foundSketches = GetSketchService.Execute(Me.SketchType, Nothing, sketchKey).GetSketches()
      If (foundSketches.Length > 0) Then
        sketch = foundSketches(0)
      End If
    End If

    Return sketch
  End Function
  Public Sub Reload() Implements ISketchCollection.Reload
  End Sub
  Public Sub Clear() Implements ICollection(Of KeyValuePair(Of String, Cad.SketchOut)).Clear
    Me.Sketches.Clear()
  End Sub
  Public Function Contains(item As KeyValuePair(Of String, Cad.SketchOut)) As Boolean Implements ICollection(Of KeyValuePair(Of String, Cad.SketchOut)).Contains
    Throw New NotImplementedException()
  End Function
  Public Function ContainsKey(key As String) As Boolean Implements IDictionary(Of String, Cad.SketchOut).ContainsKey
    Return Me.Sketches.Contains(Trim(key))
  End Function
  Public Sub CopyTo(array() As KeyValuePair(Of String, Cad.SketchOut), arrayIndex As Integer) Implements ICollection(Of KeyValuePair(Of String, Cad.SketchOut)).CopyTo
    Throw New NotImplementedException()
  End Sub
  Public Function GetEnumerator() As IEnumerator(Of KeyValuePair(Of String, Cad.SketchOut)) Implements IEnumerable(Of KeyValuePair(Of String, Cad.SketchOut)).GetEnumerator
    Throw New NotImplementedException()
  End Function
  Public Function GetEnumerator1() As IEnumerator Implements Collections.IEnumerable.GetEnumerator
    Throw New NotImplementedException()
  End Function
  ''' <summary>
  ''' Ignores the pair's value and removes by key alone.
  ''' </summary>
  Public Function Remove(item As KeyValuePair(Of String, Cad.SketchOut)) As Boolean Implements ICollection(Of KeyValuePair(Of String, Cad.SketchOut)).Remove
    Return Remove(item.Key)
  End Function
  Public Function Remove(key As String) As Boolean Implements IDictionary(Of String, Cad.SketchOut).Remove
    Return Me.Sketches.Remove(Trim(key))
  End Function
  Public Function TryGetValue(key As String, ByRef value As Cad.SketchOut) As Boolean Implements IDictionary(Of String, Cad.SketchOut).TryGetValue
    Dim result As Boolean = False

    ' Any exception from Load or the service is swallowed here, so callers see only False and a
    ' Nothing value.
    Try
      value = Load(key)
      If value IsNot Nothing Then
        result = True
      End If
    Catch
      result = False
    End Try

    Return result
  End Function
End Class
