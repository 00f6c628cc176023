Imports System.ComponentModel

''' <summary>
''' Plain record of one payment; every member is an auto-property with no checks, and Type holds a
''' combination of Types flags.
''' </summary>
Public Class Payment
    Public Property ID As Guid
    Public Property Type As Types
    Public Property CustomerID As Guid
    Public Property InvoiceID As Guid
    Public Property Amount As Decimal
    Public Property [Date] As Date
    Public Property Memo As String
    Public Property ReferenceNumber As String
    Public Property SentToQuickBooks As Boolean
    Public Property LastModified As Date
    Public Property LastModifiedBy As Guid
    Public Property CreationDate As Date
    Public Property Archived As Boolean
    Public Property SyncVersion As Long

    ''' <summary>
    ''' The values are distinct powers of two so they can be combined; for example, Partial Or Split
    ''' is 17. None is 0 and so never shows up as a set bit.
    ''' </summary>
    <Flags()> _
    Public Enum Types
        <Description("Payment")> None = 0
        <Description("Partial")> [Partial] = 1
        <Description("Full")> Full = 2
        <Description("Excessive")> Excessive = 4
        <Description("Credit")> Credit = 8
        <Description("Split")> Split = 16
        ''' <summary>
        ''' Names used by the data access: a credit, and an invoice remitted by credit, are both
        ''' Credit; an overpayment is Excessive.
        ''' </summary>
        <Description("Credit")> CreditAdjustment = Credit
        <Description("Credit")> RemitInvoice = Credit
        <Description("Excessive")> OverPayment = Excessive
        ''' <summary>
        ''' Retainer takes the next free bit, 32, so it does not collide with any earlier flag or
        ''' alias.
        ''' </summary>
        <Description("Retainer")> Retainer = 32
    End Enum
End Class
