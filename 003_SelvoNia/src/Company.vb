''' <summary>
''' A visitor's company. GetCompanyList leaves out the ones not Enabled unless asked for them.
''' </summary>
Public Class Company
    Public ID As Guid
    Public Name As String
    Public Enabled As Boolean
End Class

''' <summary>
''' A further named value held for one company, several to a company, as DBSCustomField is for a person.
''' </summary>
Public Class ExtendedCompany
    Public ID As Integer
    Public CompanyID As Guid
    Public FieldName As String
    Public Value As String
End Class
