Imports Act.Framework.Contacts
Imports Act.Framework.Companies
Imports Act.Framework.Opportunities

Public Class ActFieldsTests

    <Fact>
    Public Sub Lookups_GoByRealName_AndRemoveTakesEveryEntryOfThatField()
        Using H As New TestHost
            Dim Fields As New ActFields(H.Plugin.AM)
            Dim Mail As New ActField With {.RealName = "TBL_CONTACT.BUSINESS_EMAIL", .DisplayName = "E-mail"}
            Fields.Add(Mail)
            Fields.Add(New ActField With {.RealName = "TBL_CONTACT.CITY", .DisplayName = "City"})
            ' Mail is added a second time so that Count = 1 after Remove shows that Remove drops
            ' both entries of that RealName, not just the first.
            Fields.Add(Mail)

            Assert.True(Fields.Contains("TBL_CONTACT.CITY"))
            Assert.Equal("E-mail", Fields.GetDisplayName("TBL_CONTACT.BUSINESS_EMAIL"))
            ' A RealName that was never added is expected to give Nothing rather than throw.
            Assert.Null(Fields.GetDisplayName("TBL_CONTACT.FAX"))
            Fields.Remove(Mail)
            Assert.False(Fields.Contains("TBL_CONTACT.BUSINESS_EMAIL"))
            Assert.Equal(1, Fields.Count)
        End Using
    End Sub

    <Fact>
    Public Sub GetValue_ReadsTheHostsFields()
        Using H As New TestHost
            Dim Fields As New ActFields(H.Plugin.AM)
            Dim Person As New Contact("Eva Lang"), Firm As New Company("Vogt AG"), Deal As New Opportunity, Item As New Product
            Person.Fields("TBL_CONTACT.CITY") = "Bonn"
            Firm.Fields("TBL_COMPANY.CITY") = "Köln"
            ' The opportunity holds this field under its column name only, but the lookup below
            ' asks for TBL_OPPORTUNITY.NAME.
            Deal.Fields("NAME") = "Service"
            Item.Fields("TBL_OPPORTUNITY_PRODUCT.UNITDISCOUNT") = 0.25
            Item.Fields("TBL_OPPORTUNITY_PRODUCT.NAME") = "Support"
            H.App.ActFramework.Products.Fields.AddRange({"TBL_OPPORTUNITY_PRODUCT.UNITDISCOUNT", "TBL_OPPORTUNITY_PRODUCT.NAME"})
            H.Plugin.AM.QuoteNo = "Q-17"

            Assert.Equal("Bonn", Fields.GetValue(Person, "TBL_CONTACT.CITY"))
            ' FAX is not held by the contact, and an empty string is expected here, unlike the
            ' Nothing expected for the product's PRICE below.
            Assert.Equal("", Fields.GetValue(Person, "TBL_CONTACT.FAX"))
            Assert.Equal("Köln", Fields.GetValue(Firm, "TBL_COMPANY.CITY"))
            Assert.Equal("Service", Fields.GetValue(Deal, "TBL_OPPORTUNITY.NAME"))
            ' EXCELCONNECT.QUOTENO is no record field; its value is expected to come from
            ' AM.QuoteNo, set to Q-17 above.
            Assert.Equal("Q-17", Fields.GetValue(Deal, "EXCELCONNECT.QUOTENO"))
            ' The product stores 0.25 and 25.0 is expected, so the discount is read back as a
            ' percentage: 0.25 × 100 = 25.
            Assert.Equal(25.0, Fields.GetValue(Item, "TBL_OPPORTUNITY_PRODUCT.UNITDISCOUNT"))
            Assert.Equal("Support", Fields.GetValue(Item, "TBL_OPPORTUNITY_PRODUCT.NAME"))
            ' PRICE is neither in the product manager's Fields list nor held by the product.
            Assert.Null(Fields.GetValue(Item, "TBL_OPPORTUNITY_PRODUCT.PRICE"))
        End Using
    End Sub

End Class
