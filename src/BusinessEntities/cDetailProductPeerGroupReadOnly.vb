Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports Microsoft.Practices.EnterpriseLibrary.Validation.Validators

Namespace BusinessEntities
''' <summary>
''' A peer group of a detail product, as returned by IFoodRuleService.GetDetailProductPeerGroups.
''' </summary>
<HasSelfValidation()> _
<Serializable()> _
Public Class cDetailProductPeerGroupReadOnly
    Inherits cWICBusinessObject
End Class
End Namespace
