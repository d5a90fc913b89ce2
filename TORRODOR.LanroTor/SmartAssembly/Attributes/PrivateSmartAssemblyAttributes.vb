' Declares empty marker attributes that carry no data of their own, and compiles them only when
' the Config constant is not "Samples".
#If Config <> "Samples" Then
Namespace SmartAssembly.Attributes

    ' This attribute will cause the next member (method) not to capture its variables
<AttributeUsage(AttributeTargets.Method Or AttributeTargets.Constructor Or AttributeTargets.Class Or AttributeTargets.Struct)> _
Public NotInheritable Class DoNotCaptureVariablesAttribute
    Inherits Attribute
End Class

''' <summary>
''' Unlike its neighbours this one targets only classes and structures; Inherited:=True lets types
''' derived from a marked class report it when attributes are read with inheritance.
''' </summary>
<AttributeUsage(AttributeTargets.Struct Or AttributeTargets.Class, Inherited:=True)> _
Public NotInheritable Class DoNotCaptureFieldsAttribute
    Inherits Attribute
End Class

<AttributeUsage(AttributeTargets.Class)> _
Public NotInheritable Class DoNotSealTypeAttribute
    Inherits Attribute
End Class


''' <summary>
''' Only methods may carry this attribute, whereas ReportUsage below also accepts constructors.
''' </summary>
<AttributeUsage(AttributeTargets.Method)> _
Public NotInheritable Class ReportExceptionAttribute
    Inherits Attribute
End Class

<AttributeUsage(AttributeTargets.Method Or AttributeTargets.Constructor)> _
Public NotInheritable Class ReportUsageAttribute
    Inherits Attribute

    Public Sub New()
    End Sub
    ''' <summary>
    ''' The name argument is neither stored nor exposed as a property, so it can be read only from
    ''' the attribute's recorded constructor arguments.
    ''' </summary>
    Public Sub New(ByVal newName As String)
    End Sub
End Class

<AttributeUsage(AttributeTargets.Method Or AttributeTargets.Constructor Or AttributeTargets.Class Or AttributeTargets.Struct)> _
Public NotInheritable Class ObfuscateControlFlowAttribute
    Inherits Attribute
End Class

<AttributeUsage(AttributeTargets.Method Or AttributeTargets.Constructor Or AttributeTargets.Class Or AttributeTargets.Struct)> _
Public NotInheritable Class DoNotObfuscateControlFlowAttribute
    Inherits Attribute
End Class

<AttributeUsage(AttributeTargets.Method Or AttributeTargets.Constructor Or AttributeTargets.Class Or AttributeTargets.Struct)> _
Public NotInheritable Class EncodeStringsAttribute
    Inherits Attribute
End Class

End Namespace
#End If
