''' <summary>
''' Report object kinds by the codes that LookupHelper.getRptObjectType names.
''' </summary>
Public Enum RMObjectKind
    rmFieldObject = 1
End Enum
