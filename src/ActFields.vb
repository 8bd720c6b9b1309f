' Holds a typed list of ActField entries found by their RealName, and reads field values for
' contacts, companies, opportunities and products through the framework reached from the
' ActManager given to the constructor. Lookups scan the list in order and need an exact RealName
' match. A miss yields a fresh ActField rather than Nothing. Each GetValue overload resolves a
' field descriptor by name and reads it from the entity, returning an empty string when that
' throws.
Imports Act.Framework.MutableEntities
Imports Act.Framework.Contacts
Imports Act.Framework.Companies
Imports Act.Framework.ComponentModel
Imports Act.Framework.Opportunities
Imports Microsoft

Public Class ActFields
    Inherits System.Collections.CollectionBase

    Private AM As ActManager

    Public Sub New(ByVal ActManager As ActManager)
        AM = ActManager

    End Sub

    Public Function Contains(ByVal RealName As String) As Boolean

        For Each Field As ActField In Me
            If Field.RealName = RealName Then
                Return True
            End If
        Next
        Return False

    End Function

    Public Function Add(ByVal Value As ActField) As Integer

        Return List.Add(Value)

    End Function

    Default Public ReadOnly Property Item(ByVal index As Integer) As ActField
        Get
            Return CType(List.Item(index), ActField)
        End Get
    End Property

    Public Sub Remove(ByVal Value As ActField)

        Dim I As Integer
        ' Walking backwards keeps RemoveAt from skipping the entry that shifts into the freed
        ' slot, and it removes every reference-equal entry, not just the first.
        For I = Count - 1 To 0 Step -1
            If Item(I) Is Value Then
                RemoveAt(I)
            End If
        Next

    End Sub

    Public Function GetActField(ByVal RealName As String) As ActField
        Dim ActField As ActField

        For Each ActField In Me
            If ActField.RealName = RealName Then
                Return ActField
            End If
        Next
        ' A miss returns a new ActField, so GetDisplayName always has an object to read from.
        Return New ActField

    End Function

    Public Function GetDisplayName(ByVal RealName As String) As String

        Return GetActField(RealName).DisplayName

    End Function

    Public Function GetValue(ByVal Contact As Contact, ByVal RealName As String) As Object

        Try
            Dim desc As MutableEntityFieldDescriptor = AM.AppFramework.Contacts.GetContactFieldDescriptor(RealName, True)
            Return desc.GetValue(Contact)
        Catch
            Return ""
        End Try

    End Function

    Public Function GetValue(ByVal Company As Act.Framework.Companies.Company, ByVal RealName As String) As Object

        Try
            Dim desc As MutableEntityFieldDescriptor = AM.AppFramework.Companies.GetCompanyFieldDescriptor(RealName, True)
            Return desc.GetValue(Company)
        Catch
            Return ""
        End Try

    End Function

    Public Function GetValue(ByVal Opportunity As Opportunity, ByVal RealName As String) As Object

        ' This name skips the descriptor lookup and is answered from the manager's QuoteNo.
        If RealName = "EXCELCONNECT.QUOTENO" Then
            Return AM.QuoteNo
        End If
        Try
            ' The TBL_OPPORTUNITY. prefix is stripped before the lookup, and names without it are
            ' passed on unchanged.
            Dim desc As System.ComponentModel.PropertyDescriptor = AM.AppFramework.Opportunities.GetFieldDescriptor(RealName.Replace("TBL_OPPORTUNITY.", ""))
            Return desc.GetValue(Opportunity)
        Catch
            Return ""
        End Try

    End Function

    Public Function GetValue(ByVal Product As Act.Framework.Opportunities.Product, ByVal RealName As String) As Object

        Try

            For Each desc As DBFieldDescriptor In AM.AppFramework.Products.GetOpportunityProductFieldDescriptors()

                ' Each descriptor's TABLE.COLUMN must match RealName exactly.
                If desc.TableName & "." & desc.ColumnName = RealName Then
                    If desc.ColumnName = "UNITDISCOUNT" Then
                        Return AM.nz(desc.GetValue(Product), 0) * 100
                    Else
                        Return desc.GetValue(Product)
                    End If
                End If
            Next

        Catch ex As Exception
            Return ""
        End Try

        ' When no descriptor matches, the result is Nothing, unlike a thrown error, which gives an
        ' empty string.
        Return Nothing

    End Function

End Class
