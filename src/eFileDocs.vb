''' <summary>
''' Holds one document for an e-filing. CreateSubmission reads DocDesc, Secured, FilingType and
''' OrigLocation. The six-argument constructor does not set OrigLocation, so the caller must set it
''' before submitting.
''' </summary>
Friend Class EFileDocs
    Private propJudiciDocID As String
    ''' <summary>
    ''' JudiciDocID and every property below it just read and write a private backing field, with no
    ''' validation, trimming or change notification, so whatever a caller assigns is exactly what
    ''' later readers get.
    ''' </summary>
    Public Property JudiciDocID() As String
        Get
            Return propJudiciDocID
        End Get
        Set(ByVal Value As String)
            propJudiciDocID = Value
        End Set
    End Property
    ''' <summary>
    ''' Only the six-argument constructor upper-cases the description; assigning DocDesc through
    ''' this setter stores the text exactly as given.
    ''' </summary>
    Private propDocDesc As String
    Public Property DocDesc() As String
        Get
            Return propDocDesc
        End Get
        Set(ByVal Value As String)
            propDocDesc = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter accepts any string; the mapping of "NONE" and free text to a code and a reason
    ''' happens only in the six-argument constructor.
    ''' </summary>
    Private propSecured As String
    Public Property Secured() As String
        Get
            Return propSecured
        End Get
        Set(ByVal Value As String)
            propSecured = Value
        End Set
    End Property

    Private propOrigLocation As String
    Public Property OrigLocation() As String
        Get
            Return propOrigLocation
        End Get
        Set(ByVal Value As String)
            propOrigLocation = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the six-argument constructor assigns SecuredReason; the empty constructor leaves it
    ''' Nothing until a caller sets it.
    ''' </summary>
    Private propSecuredReason As String
    Public Property SecuredReason() As String
        Get
            Return propSecuredReason
        End Get
        Set(ByVal Value As String)
            propSecuredReason = Value
        End Set
    End Property

    Private propFilingID As String
    Public Property FilingID() As String
        Get
            Return propFilingID
        End Get
        Set(ByVal Value As String)
            propFilingID = Value
        End Set
    End Property

    ''' <summary>
    ''' FilingDate and FilingTime are kept as separate strings exactly as passed in; nothing here
    ''' parses them or checks their format.
    ''' </summary>
    Private propFilingDate As String
    Public Property FilingDate() As String
        Get
            Return propFilingDate
        End Get
        Set(ByVal Value As String)
            propFilingDate = Value
        End Set
    End Property

    Private propFilingTime As String
    Public Property FilingTime() As String
        Get
            Return propFilingTime
        End Get
        Set(ByVal Value As String)
            propFilingTime = Value
        End Set
    End Property

    Private propImgDocID As String
    Public Property ImgDocID() As String
        Get
            Return propImgDocID
        End Get
        Set(ByVal Value As String)
            propImgDocID = Value
        End Set
    End Property

    ''' <summary>
    ''' Filed starts False under both constructors, and nothing in this class changes it, so it
    ''' reflects only what callers assign.
    ''' </summary>
    Private propFiled As Boolean
    Public Property Filed() As Boolean
        Get
            Return propFiled
        End Get
        Set(ByVal Value As Boolean)
            propFiled = Value
        End Set
    End Property
    Private propRSEntryID As String
    Public Property RSEntryID() As String
        Get
            Return propRSEntryID
        End Get
        Set(ByVal Value As String)
            propRSEntryID = Value
        End Set
    End Property

    'Stores certain data when a document is being saved through e-filing
    Private propImportFlag As String = "Y"
    ''' <summary>
    ''' The field initializer runs before either constructor body, so ImportFlag is "Y" whether the
    ''' object comes from the empty or the six-argument constructor, until a caller overwrites it.
    ''' </summary>
    Public Property ImportFlag() As String
        Get
            Return propImportFlag
        End Get
        Set(ByVal Value As String)
            propImportFlag = Value
        End Set
    End Property

    Private propSourceType As String
    Public Property SourceType() As String
        Get
            Return propSourceType
        End Get
        Set(ByVal Value As String)
            propSourceType = Value
        End Set
    End Property

    Private propSourceID As String
    Public Property SourceID() As String
        Get
            Return propSourceID
        End Get
        Set(ByVal Value As String)
            propSourceID = Value
        End Set
    End Property

    Private propLitigantType As String
    Public Property LitigantType() As String
        Get
            Return propLitigantType
        End Get
        Set(ByVal Value As String)
            propLitigantType = Value
        End Set
    End Property

    Private propLitgantSequence As String
    Public Property LitgantSequence() As String
        Get
            Return propLitgantSequence
        End Get
        Set(ByVal Value As String)
            propLitgantSequence = Value
        End Set
    End Property

    Private propLitigantID As String
    Public Property LitigantID() As String
        Get
            Return propLitigantID
        End Get
        Set(ByVal Value As String)
            propLitigantID = Value
        End Set
    End Property

    Private propPrintFlag As String
    Public Property PrintFlag() As String
        Get
            Return propPrintFlag
        End Get
        Set(ByVal Value As String)
            propPrintFlag = Value
        End Set
    End Property

    ''' <summary>
    ''' This is a String property of the document, not the number of documents; callers count the
    ''' EFileDocs collection instead.
    ''' </summary>
    Private propCount As String
    Public Property Count() As String
        Get
            Return propCount
        End Get
        Set(ByVal Value As String)
            propCount = Value
        End Set
    End Property

    Private propXML As String
    Public Property XML() As String
        Get
            Return propXML
        End Get
        Set(ByVal Value As String)
            propXML = Value
        End Set
    End Property

    Private propFileStamp As String
    Public Property FileStamp() As String
        Get
            Return propFileStamp
        End Get
        Set(ByVal Value As String)
            propFileStamp = Value
        End Set
    End Property

    Private propRuling As String
    Public Property Ruling() As String
        Get
            Return propRuling
        End Get
        Set(ByVal Value As String)
            propRuling = Value
        End Set
    End Property

    Private propDocType As String
    Public Property DocType() As String
        Get
            Return propDocType
        End Get
        Set(ByVal Value As String)
            propDocType = Value
        End Set
    End Property

    ''' <summary>
    ''' Flattened likewise starts False with both constructors.
    ''' </summary>
    Private propFlattened As Boolean
    Public Property Flattened() As Boolean
        Get
            Return propFlattened
        End Get
        Set(ByVal Value As Boolean)
            propFlattened = Value
        End Set
    End Property

    Private propFileStampRange As String
    Public Property FileStampRange() As String
        Get
            Return propFileStampRange
        End Get
        Set(ByVal Value As String)
            propFileStampRange = Value
        End Set
    End Property

    Private propParty As String
    Public Property Party() As String
        Get
            Return propParty
        End Get
        Set(ByVal Value As String)
            propParty = Value
        End Set
    End Property

    Private propExhibitNum As String
    Public Property ExhibitNum() As String
        Get
            Return propExhibitNum
        End Get
        Set(ByVal Value As String)
            propExhibitNum = Value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 0, which CreateSubmission writes as RECAUT "0".
    ''' </summary>
    Private propFilingType As Integer
    ''' <summary>
    ''' Any Integer is accepted here; nothing in this class limits FilingType to a set of values.
    ''' </summary>
    Public Property FilingType() As Integer
        Get
            Return propFilingType
        End Get
        Set(ByVal Value As Integer)
            propFilingType = Value
        End Set
    End Property


    ''' <summary>
    ''' prmDocDesc is upper-cased, so a null description throws here. CreateSubmission later appends
    ''' " Filed", e.g. "MOTION Filed".
    ''' </summary>
    Public Sub New(ByVal prmJudiciDocID As String, ByVal prmDocDesc As String, ByVal prmSecured As String, ByVal prmFilingID As String, ByVal prmFilingDate As String, ByVal prmFilingTime As String)
        propJudiciDocID = prmJudiciDocID
        ' ToUpper() with no arguments follows the current culture, so for example "motion to
        ' dismiss" is stored as "MOTION TO DISMISS".
        propDocDesc = prmDocDesc.ToUpper()

        ' "NONE" becomes "N" with no reason, and Y, C, S and N pass through unchanged. Any other
        ' text becomes "Y" and is kept as the reason, e.g. "SEALED BY ORDER" gives Secured "Y".
        Select Case prmSecured
            Case "NONE"

                propSecured = "N"
                propSecuredReason = ""

            ' These codes are stored as given and SecuredReason is not touched, so it stays
            ' Nothing here rather than the "" that the "NONE" branch writes.
            Case "Y", "C", "S", "N"

                propSecured = prmSecured

            Case Else

                propSecured = "Y"
                propSecuredReason = prmSecured

        End Select

        ' The filing ID, date and time are stored verbatim, so Nothing arguments remain Nothing.
        propFilingID = prmFilingID
        propFilingDate = prmFilingDate
        propFilingTime = prmFilingTime

        ' Documents built this way default to type "1". The empty constructor leaves DocType as
        ' Nothing.
        propDocType = "1"

    End Sub

    ''' <summary>
    ''' The empty constructor leaves every field at its type default (Nothing for strings, False for
    ''' Booleans, 0 for FilingType) apart from ImportFlag, so Secured, DocDesc and FilingID stay
    ''' Nothing until assigned through the properties.
    ''' </summary>
    Public Sub New()

    End Sub


End Class
