' Stand-in for the outside library Prisavo.eCAS.dll. Only the enum member GetData.NewPurchaseSaveAndStatement.vb uses:
' Prisavo.eCAS.CAMS.Document, passed as the statement service's Integer LanguageType. The real
' library's number for Document is not known here; this one has the default value of a sole member (0).
Namespace Prisavo.eCAS

    Public Enum CAMS
        Document
    End Enum

End Namespace
