Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.FoodRuleController.Interface.BusinessEntities

Namespace Services
Public Interface IFoodRuleService

          ' <summary>
        ' Get a list of Containers that contain Detail Products 
        ' </summary>
        '-- Used in Rule Upload THIN app 

        Function GetContainersWithDetailproduct(ByVal activeOnly As Boolean, _
                                                ByVal withBlank As Boolean) As ClientList(Of cProdContainerReadOnly)
        ''' <summary>
        ''' Overloaded by argument list. This one has no category filter, while the next narrows the
        ''' result to one food category.
        ''' </summary>
        Function GetContainers(ByVal activeOnly As Boolean, _
                                                ByVal withBlank As Boolean) As ClientList(Of cProdContainerReadOnly)

        Function GetContainers(ByVal foodCategoryID As Guid, _
             ByVal activeOnly As Boolean, _
             ByVal withBlank As Boolean) As ClientList(Of cProdContainerReadOnly)

        Function GetDetailProducts(ByVal containerId As Guid _
           , ByVal activeOnly As Boolean _
           , ByVal withBlank As Boolean) As ClientList(Of cDetailProductReadOnly)

        Function GetContainer(ByVal deptailProductId As Guid) As cProdContainerReadOnly

    Function GetParticipantProfiles(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cPProfileReadOnly)

    Function GetModelRXs(ByVal activeOnly As Boolean, _
                         ByVal withBlank As Boolean) As ClientList(Of cMRxReadOnly)

        Function GetModelRXs(ByVal profileId As System.Guid _
           , ByVal activeOnly As Boolean, _
           ByVal withBlank As Boolean) As ClientList(Of cMRxReadOnly)

        Function GetModelRx(ByVal modelId As Guid) As cModelForProfile

    Function GetParticipantProfile(ByVal profileId As Guid) As cPProfileReadOnly

    ''' <summary>
    ''' Two profile lookups share this name: this one takes an age range, the next a single age. All
    ''' ages are Nullable(Of Byte), so Nothing can be passed for any of them.
    ''' </summary>
    Function GetParticipantProfile(participantType As String, _
                                   bfLevel As String, _
                                   specialDiet As Boolean, _
                                   multiples As Boolean, _
                                   minAge As Nullable(Of Byte), _
                                   maxAge As Nullable(Of Byte)) As cPProfileReadOnly

    Function GetParticipantProfile(participantType As String, _
                                   bfLevel As String, _
                                   specialDiet As Boolean, _
                                   multiples As Boolean, _
                                   Age As Nullable(Of Byte)) As cPProfileReadOnly


    ''' <summary>
    ''' These two overloads differ only in the second argument. A Date selects by effective begin
    ''' date and a Boolean by active status, so passing the wrong type silently picks the other
    ''' overload.
    ''' </summary>
    Function GetModelRxsForProfile(ByVal profileId As Guid, ByVal EffectiveBegDt As Date, ByVal withBlank As Boolean) As ClientList(Of cModelForProfile)

    Function GetModelRxsForProfile(ByVal profileId As Guid, ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cModelForProfile)

      Function GetModelRxsForParticipantType(ByVal participantTypeCd As String, ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cMRxReadOnly)

      ''' <summary>
      ''' Takes no date. The next overload adds one.
      ''' </summary>
      Function GetFoodRulesForProfile(profileId As Guid) As ClientList(Of cFoodRuleForProfile)

        Function GetFoodRulesForProfile(ByVal ProfileId As Guid, ByVal fdtu As Date) As ClientList(Of cFoodRuleForProfile)


        Function GetFoodItemsInFoodRule(ByVal foodRuleID) As ClientList(Of cFoodInFoodRule)

        Function GetAllDetailProducts(ByVal withBlank As Boolean) As ClientList(Of cDetailProductReadOnly)

        ''' <summary>
        ''' The one-argument overload takes no includeInvalidDPIds flag.
        ''' </summary>
        Function GetAllDetailProducts(ByVal withBlank As Boolean, ByVal includeInvalidDPIds As Boolean) As ClientList(Of cDetailProductReadOnly)

        Function GetFoodCategories(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cFoodCategoryReadOnly)

        Function GetFoodCategoriesAndSubCategories(ByVal activeOnly As Boolean, ByVal withBlank As Boolean) As ClientList(Of cFoodCategoryReadOnly)

        Function GetProducts(ByVal activeOnly As Boolean, _
                             ByVal withBlank As Boolean) As ClientList(Of cProductReadOnly)

        ''' <summary>
        ''' effectiveDate is Nullable, so Nothing can be passed.
        ''' </summary>
        Function GetProducts(ByVal effectiveDate As Nullable(Of Date), _
                             ByVal activeOnly As Boolean, _
                             ByVal withBlank As Boolean) As ClientList(Of cProductReadOnly)

        Function GetProduct(ByVal productId As Guid) As cProductReadOnly

        '''<summary>
        ''' Get the list of Detail ProductPeer Groups
        ''' </summary>

        Function GetDetailProductPeerGroups(ByVal dtlproductID As Guid) As ClientList(Of cDetailProductPeerGroupReadOnly)


        ''' <summary>
        '''  Gets the matching WIC Formula Level based on Age/Ounce/Formula Form (type)  and Size (ounces)
        ''' </summary>
        ''' <param name="age">age if person in months (as per FR Prog ES)</param>
        ''' <param name="formulaType">formula type as Formula Forms 'SC', 'RTF', 'CON'</param>
        ''' <param name="size">Size in ounces</param>
        ''' <returns>WICFormulaLevel object containing the specified values</returns>
        '''------------------------------------------------------------------------------
 
        Function GetWICFormulaLevel(ByVal age As Short, ByVal formulaType As String, ByVal size As Short) As cWICFormulaLevelReadOnly

        ''' <summary>
         '''   Gets the maximum formula for the selected breastfeeding type from the breastfeeding matrix. 
         '''   Depends on age and formula type.
         ''' </summary>
         ''' <param name="age">age if person in months (as per FR Prog ES)</param>
         ''' <param name="formulaType">formula type as Formula Forms 'SC', 'RTF', 'CON'</param>
         ''' <param name="size">Size in ounces</param>
         ''' <returns>maximum formula setup as per BF type selected</returns>
         '''------------------------------------------------------------------------------
        Function GetFormulaMaxForBFType(ByVal age As Short, ByVal formulaType As String, ByVal size As Short) As Short

        ''' <summary>
        '''   Enforce rules around what food items are displayed in not based on PP type
        ''' </summary>
        ''' <param name="age">age if person in months (as per FR Prog ES)</param>
        Function IsWICFormulaLevelWithinRange(ByVal age As Short, ByVal formulatype As String, ByVal size As Short) As Byte

        ''' <summary>
        ''' Three overloads are chosen by argument type: a set of detail product IDs, a single
        ''' product ID, or the activeOnly flag.
        ''' </summary>
        Function GetDPSupplements(ByVal DPIds As IEnumerable(Of Guid)) As IEnumerable(Of cDPSupplement)

        Function GetDPSupplements(ByVal productId As Guid) As IEnumerable(Of cDPSupplement)

        Function GetDPSupplements(ByVal activeOnly As Boolean) As IEnumerable(Of cDPSupplement)


    End Interface

End Namespace
