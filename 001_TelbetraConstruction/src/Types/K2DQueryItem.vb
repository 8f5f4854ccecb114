' Models a query filter as a tree of items read from an ArchiveStream and evaluated against a
' QueryFilterVariables set. K2DQueryItemListe reads a count and then one type tag per item,
' building value items, compare items or nested terms, which load their own list recursively. Each
' item's load first runs the base read of its combination and then reads its own fields.
' GetVariables collects the variable numbers the items register. DoesMatch folds the items'
' results left to right, using each item's Combination to decide how it joins the running result.
Imports Telbetra.Construction.Schema
Imports Telbetra.Framework.IO
Imports System.Runtime.InteropServices

Namespace Types

    Public Class K2DQueryItem
        ''' <summary>
        ''' Tells how an item's result joins the running result of its list. CombinationNothing
        ''' replaces the running result instead of combining with it.
        ''' </summary>
        Public Enum CombinationType
            CombinationNothing
            CombinationAnd
            CombinationOr
        End Enum
        ''' <summary>
        ''' K2DQueryItemCompare handles only some of these: Equal and NotEqual for all three value
        ''' types, the four ordering tests for integers and reals, and Contains and ContainsNot for
        ''' strings. Every other operation and type pairing leaves its result False.
        ''' </summary>
        Public Enum ItemOperation
            OperationEqual
            OperationNotEqual
            OperationSmaller
            OperationSmallerEqual
            OperationGreater
            OperationGreaterEqual
            OperationEqualRegularExp
            OperationNotEqualRegularExp
            OperationIsEmpty
            OperationNotEmpty
            OperationIn
            OperationNotIn
            OperationContains
            OperationContainsNot

        End Enum

        Private _Combination As CombinationType

        Public Sub New()
            Combination = CombinationType.CombinationNothing
        End Sub

        Property Combination As CombinationType
            Get
                ' Assigning to the property name inside Get sets the value the getter returns.
                Combination = _Combination
            End Get
            Set(ByVal value As CombinationType)
                _Combination = value
            End Set
        End Property


        ''' <summary>
        ''' Reads one byte and one Int32 that are consumed but not used, then the combination as an
        ''' Int32. Subclasses call this first, so these values always precede their own fields in
        ''' the stream.
        ''' </summary>
        Public Overridable Sub LoadFromArchiveStream(ByRef stream As Telbetra.Framework.IO.ArchiveStream)
            stream.ReadByte()
            stream.ReadInt32()
            Dim tmpCombi As Integer = stream.ReadInt32
            ' The Int32 maps to the enum by position, so 0, 1 and 2 mean Nothing, And and Or.
            Combination = tmpCombi
        End Sub
        ''' <summary>
        ''' Base items register no variables, and the base DoesMatch always returns True.
        ''' </summary>
        Public Overridable Sub FillVariables(ByRef ptVars As QueryFilterVariables)
        End Sub

        Public Overridable Function DoesMatch(ByRef ptVars As QueryFilterVariables) As Boolean
            Return True
        End Function

    End Class

    Public Class K2DQueryItemCompare
        Inherits K2DQueryItem

        Private _Variable1 As Integer
        Private _Operation As ItemOperation
        Private _Variable2 As Integer

        Public Sub New()
            MyBase.New()
            Variable1 = 0
            Variable2 = 0

        End Sub
        Property Variable1 As Integer
            Get
                Variable1 = _Variable1
            End Get
            Set(ByVal value As Integer)
                _Variable1 = value
            End Set

        End Property

        Property Operation As ItemOperation
            Get
                Operation = _Operation
            End Get
            Set(ByVal value As ItemOperation)
                _Operation = value
            End Set

        End Property

        Property Variable2 As Integer
            Get
                Variable2 = _Variable2
            End Get
            Set(ByVal value As Integer)
                _Variable2 = value
            End Set

        End Property

        Public Overrides Sub LoadFromArchiveStream(ByRef stream As Telbetra.Framework.IO.ArchiveStream)
            ' Reads the base fields first, then one unused byte and the first variable number.
            ' Next comes the operation as an Int32 in enum order (0 is OperationEqual, 2 is
            ' OperationSmaller), then the second variable number.
            MyBase.LoadFromArchiveStream(stream)
            stream.ReadByte()
            Variable1 = stream.ReadInt32
            Dim tmpInt As Integer = stream.ReadInt32
            Operation = tmpInt
            Variable2 = stream.ReadInt32

        End Sub
        ''' <summary>
        ''' Registers both variable numbers with ptVars; DoesMatch later looks both numbers up in
        ''' ptVars.Dict.
        ''' </summary>
        Public Overrides Sub FillVariables(ByRef ptVars As QueryFilterVariables)
            ptVars.AddVariable(Variable1)
            ptVars.AddVariable(Variable2)
        End Sub
        ''' <summary>
        ''' If either number has no entry, the result is False. The value type comes from the first
        ''' variable only, and the second variable is read through the same typed accessor. Example:
        ''' integers 3 and 5 with OperationSmaller give True, and strings "abc" and "b" with
        ''' OperationContains give True.
        ''' </summary>
        Public Overrides Function DoesMatch(ByRef ptVars As QueryFilterVariables) As Boolean
            Dim result As Boolean
            Dim vvar1 As QueryFilterValue = Nothing
            Dim vvar2 As QueryFilterValue = Nothing

            ptVars.Dict.TryGetValue(Variable1, vvar1)
            ptVars.Dict.TryGetValue(Variable2, vvar2)
            ' Both lookups must succeed; a missing variable never matches, whatever the operation.
            If Not vvar1 Is Nothing And Not vvar2 Is Nothing Then
                Select Case vvar1.Typ

                    Case QueryFilterValue.ValueType.TypeString
                        Select Case Operation
                            Case ItemOperation.OperationEqual
                                result = vvar1.ValueString = vvar2.ValueString
                                Exit Select
                            Case ItemOperation.OperationNotEqual
                                result = vvar1.ValueString <> vvar2.ValueString
                                Exit Select
                            Case ItemOperation.OperationContains
                                result = vvar1.ValueString.Contains(vvar2.ValueString)
                                Exit Select
                            Case ItemOperation.OperationContainsNot
                                result = Not vvar1.ValueString.Contains(vvar2.ValueString)
                                Exit Select
                        End Select
                        Exit Select

                    Case QueryFilterValue.ValueType.TypeInteger
                        Select Case Operation
                            Case ItemOperation.OperationEqual
                                result = vvar1.ValueInteger = vvar2.ValueInteger
                                Exit Select
                            Case ItemOperation.OperationNotEqual
                                result = vvar1.ValueInteger <> vvar2.ValueInteger
                                Exit Select
                            Case ItemOperation.OperationSmaller
                                result = vvar1.ValueInteger < vvar2.ValueInteger
                                Exit Select
                            Case ItemOperation.OperationSmallerEqual
                                result = vvar1.ValueInteger <= vvar2.ValueInteger
                                Exit Select
                            Case ItemOperation.OperationGreater
                                result = vvar1.ValueInteger > vvar2.ValueInteger
                                Exit Select
                            Case ItemOperation.OperationGreaterEqual
                                result = vvar1.ValueInteger >= vvar2.ValueInteger
                                Exit Select
                        End Select
                        Exit Select

                    Case QueryFilterValue.ValueType.TypeReal
                        Select Case Operation
                            Case ItemOperation.OperationEqual
                                result = vvar1.ValueReal = vvar2.ValueReal
                                Exit Select
                            Case ItemOperation.OperationNotEqual
                                result = vvar1.ValueReal <> vvar2.ValueReal
                                Exit Select
                            Case ItemOperation.OperationSmaller
                                result = vvar1.ValueReal < vvar2.ValueReal
                                Exit Select
                            Case ItemOperation.OperationSmallerEqual
                                result = vvar1.ValueReal <= vvar2.ValueReal
                                Exit Select
                            Case ItemOperation.OperationGreater
                                result = vvar1.ValueReal > vvar2.ValueReal
                                Exit Select
                            Case ItemOperation.OperationGreaterEqual
                                result = vvar1.ValueReal >= vvar2.ValueReal
                                Exit Select
                        End Select
                        Exit Select
                End Select
            Else
                vvar1 = Nothing
                vvar2 = Nothing
                result = False
            End If

            Return result

        End Function

    End Class
    Public Class K2DQueryItemListe
        ''' <summary>
        ''' Kept in stream order, which DoesMatch depends on because it folds the items left to
        ''' right.
        ''' </summary>
        Public m_Items As New Generic.List(Of K2DQueryItem)
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Reads one unused byte, an Int32 item count, and then for each item an Int32 type tag
        ''' followed by that item's own data. Tag 0 makes a K2DQueryItemValue, 1 a
        ''' K2DQueryItemCompare and 2 a K2DQueryItemTerm, whose nested list is read by this same
        ''' method.
        ''' </summary>
        Public Sub LoadFromArchiveStream(ByRef stream As Telbetra.Framework.IO.ArchiveStream)
            Dim i As Integer
            Dim iType As Integer
            stream.ReadByte()
            i = stream.ReadInt32()
            Dim x As Integer = 1
            ' A count of zero or less leaves the list empty.
            Do While x <= i
                iType = stream.ReadInt32()
                Select Case iType
                    Case 0
                        Dim tmpVal As New K2DQueryItemValue
                        tmpVal.LoadFromArchiveStream(stream)
                        m_Items.Add(tmpVal)
                    Case 1
                        Dim tmpVal As New K2DQueryItemCompare
                        tmpVal.LoadFromArchiveStream(stream)
                        m_Items.Add(tmpVal)
                    Case 2
                        Dim tmpTerm As New K2DQueryItemTerm
                        tmpTerm.LoadFromArchiveStream(stream)
                        m_Items.Add(tmpTerm)
                    ' An unknown tag adds no item and reads nothing more for it, yet still counts
                    ' toward the item total.
                    Case Else

                End Select
                x += 1
            Loop
        End Sub
        ''' <summary>
        ''' Returns a fresh QueryFilterVariables holding the variable numbers registered by the
        ''' items, including those inside nested terms.
        ''' </summary>
        Public Function GetVariables() As QueryFilterVariables
            Dim Result As New QueryFilterVariables
            FillVariables(Result)
            Return Result
        End Function
        Private Sub FillVariables(ByRef ptVars As QueryFilterVariables)
            For Each item In Me.m_Items
                item.FillVariables(ptVars)
            Next
        End Sub

        ''' <summary>
        ''' Folds left to right with no precedence: each item's Combination says how its result
        ''' joins the result so far, and the first item just sets it. Example: A true (Nothing), B
        ''' false (And), C true (Or) give true, then false, then true, which is (A And B) Or C. An
        ''' empty list returns True.
        ''' </summary>
        Public Function DoesMatch(ByRef ptVars As QueryFilterVariables) As Boolean
            Dim Result As Boolean = True
            Dim ItemNr As Integer = 0
            For Each item In Me.m_Items
                ItemNr += 1
                Dim tmpRes As Boolean = item.DoesMatch(ptVars)
                Select Case item.Combination
                    Case K2DQueryItem.CombinationType.CombinationNothing
                        Result = tmpRes
                    Case K2DQueryItem.CombinationType.CombinationAnd
                        If ItemNr = 1 Then
                            Result = tmpRes
                        Else
                            Result = Result And tmpRes
                        End If
                    Case K2DQueryItem.CombinationType.CombinationOr
                        If ItemNr = 1 Then
                            Result = tmpRes
                        Else
                            Result = Result Or tmpRes
                        End If
                End Select
            Next
            Return Result
        End Function

    End Class

    ''' <summary>
    ''' Acts as a bracket: its own Combination joins it to the outer list, while its result is that
    ''' of the inner list.
    ''' </summary>
    Public Class K2DQueryItemTerm
        Inherits K2DQueryItem

        Public Items As New K2DQueryItemListe

        Public Sub New()

        End Sub

        ''' <summary>
        ''' After the base fields and one unused byte, the nested list follows directly, so terms
        ''' can nest to any depth in the stream.
        ''' </summary>
        Public Overrides Sub LoadFromArchiveStream(ByRef stream As Telbetra.Framework.IO.ArchiveStream)
            MyBase.LoadFromArchiveStream(stream)
            stream.ReadByte()
            Items.LoadFromArchiveStream(stream)

        End Sub

        Public Overrides Sub FillVariables(ByRef ptVars As QueryFilterVariables)
            For Each item In Items.m_Items
                item.FillVariables(ptVars)
            Next
        End Sub
        Public Overrides Function DoesMatch(ByRef ptVars As QueryFilterVariables) As Boolean
            Return Items.DoesMatch(ptVars)
        End Function


    End Class

End Namespace
