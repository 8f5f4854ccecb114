Imports Telbetra.Construction
Namespace Global.Solrelio

    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SessionStatus", WrapperNamespace:="http://ws.gate.addon.configurator.example/", IsWrapped:=True)> _
    Partial Public Class SessionStatusRequest

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.gate.addon.configurator.example/", Order:=0), _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public token As String

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.gate.addon.configurator.example/", Order:=1), _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public session_token As String

        ''' <summary>
        ''' Leaves token and session_token Nothing, so a request built this way carries neither
        ''' value until both fields are assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Copies both arguments into the fields of the same names. Me. marks the fields, because
        ''' the parameters shadow them inside the constructor.
        ''' </summary>
        Public Sub New(ByVal token As String, ByVal session_token As String)
            MyBase.New()
            Me.token = token
            Me.session_token = session_token
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SessionStatusResponse", WrapperNamespace:="http://ws.gate.addon.configurator.example/", IsWrapped:=True)> _
    Partial Public Class SessionStatusResponse

        ''' <summary>
        ''' The field uses the escaped keyword [return], so the XmlElement attribute names the
        ''' element "return" explicitly. The answer is read as plain text, with no structure beyond
        ''' the string.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.gate.addon.configurator.example/", Order:=0), _
         System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public [return] As String

        ''' <summary>
        ''' Leaves [return] Nothing. A caller that reads the answer should expect Nothing when no
        ''' value has been set.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The brackets are needed because Return is a reserved word in Visual Basic. Me.[return]
        ''' is the field and [return] alone is the parameter.
        ''' </summary>
        Public Sub New(ByVal [return] As String)
            MyBase.New()
            Me.[return] = [return]
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(WrapperName:="DeleteKonfigurationen", WrapperNamespace:="http://ws.gate.addon.configurator.example/", IsWrapped:=True)> _
    Partial Public Class DeleteKonfigurationenRequest

        ''' <summary>
        ''' DeleteKonfigurationen orders transkey first and token second, which is the reverse of
        ''' SessionStatus. The Order value, not the declaration position, fixes the sequence of
        ''' elements inside the wrapper.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.gate.addon.configurator.example/", Order:=0), _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public transkey As String

        ''' <summary>
        ''' Order 1 puts token after transkey. Swapping the Order values would change the element
        ''' sequence the wrapper is built and read with.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.gate.addon.configurator.example/", Order:=1), _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public token As String

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The argument order matches the Order values, transkey then token. Both are strings, so a
        ''' positional call that swaps them still compiles and fills the wrong fields.
        ''' </summary>
        Public Sub New(ByVal transkey As String, ByVal token As String)
            MyBase.New()
            Me.transkey = transkey
            Me.token = token
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(WrapperName:="DeleteKonfigurationenResponse", WrapperNamespace:="http://ws.gate.addon.configurator.example/", IsWrapped:=True)> _
    Partial Public Class DeleteKonfigurationenResponse

        ''' <summary>
        ''' This result is a plain Boolean with no Nothing state, unlike the nullable result of the
        ''' copy response. The parameterless constructor leaves it False.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.gate.addon.configurator.example/", Order:=0), _
         System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public [return] As Boolean

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Stores the given flag. False here cannot be told apart from the value a new instance
        ''' already has.
        ''' </summary>
        Public Sub New(ByVal [return] As Boolean)
            MyBase.New()
            Me.[return] = [return]
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(WrapperName:="CopyKonfigurationPosition", WrapperNamespace:="http://ws.gate.addon.configurator.example/", IsWrapped:=True)> _
    Partial Public Class CopyKonfigurationPositionRequest

        ''' <summary>
        ''' CopyKonfigurationPosition carries five body elements in Order 0 to 4: token, transkey,
        ''' positions_id, new_transkey and new_position_id. Each one keeps the Unqualified form.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.gate.addon.configurator.example/", Order:=0), _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public token As String

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.gate.addon.configurator.example/", Order:=1), _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public transkey As String

        ''' <summary>
        ''' The element names come straight from the field names. positions_id and new_position_id
        ''' are written exactly as spelled, and renaming a field renames its element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.gate.addon.configurator.example/", Order:=2), _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public positions_id As String

        ''' <summary>
        ''' Order 3 and 4 place the two new_ fields after the three leading ones, and the wrapper
        ''' keeps that sequence.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.gate.addon.configurator.example/", Order:=3), _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public new_transkey As String

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.gate.addon.configurator.example/", Order:=4), _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public new_position_id As String

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The parameters follow the Order values one to one. All five are strings, so a mixed-up
        ''' positional call compiles without complaint.
        ''' </summary>
        Public Sub New(ByVal token As String, ByVal transkey As String, ByVal positions_id As String, ByVal new_transkey As String, ByVal new_position_id As String)
            MyBase.New()
            Me.token = token
            Me.transkey = transkey
            Me.positions_id = positions_id
            Me.new_transkey = new_transkey
            Me.new_position_id = new_position_id
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(WrapperName:="CopyKonfigurationPositionResponse", WrapperNamespace:="http://ws.gate.addon.configurator.example/", IsWrapped:=True)> _
    Partial Public Class CopyKonfigurationPositionResponse

        ''' <summary>
        ''' Nullable Boolean with IsNullable True: Nothing is written as an element marked nil
        ''' instead of being dropped. A nil answer reads back as Nothing, a third state beside True
        ''' and False.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.gate.addon.configurator.example/", Order:=0), _
         System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=True)> _
        Public [return] As System.Nullable(Of Boolean)

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Accepts Nothing as well as True or False, so a response can be built that holds no
        ''' result.
        ''' </summary>
        Public Sub New(ByVal [return] As System.Nullable(Of Boolean))
            MyBase.New()
            Me.[return] = [return]
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetKonfigurationen", WrapperNamespace:="http://ws.gate.addon.configurator.example/", IsWrapped:=True)> _
    Partial Public Class GetKonfigurationenRequest

        ''' <summary>
        ''' GetKonfigurationen uses the same transkey-then-token order as DeleteKonfigurationen,
        ''' with Unqualified element names.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.gate.addon.configurator.example/", Order:=0), _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public transkey As String

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.gate.addon.configurator.example/", Order:=1), _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public token As String

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The positional arguments follow that order, transkey first. Passing token first would
        ''' put each value into the other field.
        ''' </summary>
        Public Sub New(ByVal transkey As String, ByVal token As String)
            MyBase.New()
            Me.transkey = transkey
            Me.token = token
        End Sub
    End Class
End Namespace
