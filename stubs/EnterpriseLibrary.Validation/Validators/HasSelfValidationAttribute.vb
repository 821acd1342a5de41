' Stand-in for the EnterpriseLibrary.Validation package, which the package registry here does not
' serve. It holds only the attribute that the entities carry; no entity declares a self-validation
' method, so nothing here validates.
Namespace Validators
    ''' <summary>
    ''' Marks a class whose instances validate themselves.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Class Or AttributeTargets.Struct, AllowMultiple:=False, Inherited:=False)>
    Public NotInheritable Class HasSelfValidationAttribute
        Inherits Attribute
    End Class
End Namespace
