Option Strict Off
Option Explicit On

''' <summary>
''' Holds the data for one cavity. Each property only copies its value to or from a private field,
''' with no checks and no effect on other fields, so keeping related values consistent, such as
''' IsFootPrint and FootPrintID, is up to the code that sets them.
''' </summary>
Public Class CavityInfo

    ''' <summary>
    ''' Declared as Object so any kind of cavity object can be stored; it stays Nothing until Cavity
    ''' is set.
    ''' </summary>
    Private mvarCavity As Object
    Private mvarCompID As String
    Private mvarCavityID As String '//A unique ID based on CompID + "_" + Incremental Counter
    Private mvarIsFootPrint As Boolean
    Private mvarFootPrintID As String '//Contains the CompID if IsFootprint = True
    Private mvarCavityType As String
    Private mvarPortApplicationName As String
    Private mvarStep0Angle As Double
    Private mvarIsSunCavity As Boolean
    Private mvarSunLSRadius As Double

    Private mvarCavityNameInLibrary As String
    Private mvarDisplayName As String
    Private mvarIsXPort As Boolean
    Private mvarIsWorkPort As Boolean
    Private mvarIsFlange As Boolean
    ''' <summary>
    ''' Starts as an empty string, not Nothing, so callers can compare or join it without a null
    ''' check.
    ''' </summary>
    Private mvarCavityTypeForOrifice As String = ""
    ''' <summary>
    ''' -1 marks a step index that has not been set, keeping it apart from a real index of 0.
    ''' </summary>
    Private mvarThreadedStep As Short = -1
    ''' <summary>
    ''' Same -1 meaning as mvarThreadedStep.
    ''' </summary>
    Private mvarOrificeStartIndex As Short = -1
    Private mvarIsOrificePlug As Boolean
    ''' <summary>
    ''' Both merge fields start as empty strings and keep that value until their properties are set.
    ''' </summary>
    Private mvarMergeOrificeNodeID As String = ""
    Private mvarMergedOrificeCavityName As String = ""

    Public Property SunLSRadius() As Double
        Get
            SunLSRadius = mvarSunLSRadius
        End Get
        Set(ByVal value As Double)
            mvarSunLSRadius = value
        End Set
    End Property

    Public Property IsSunCavity() As Boolean
        Get
            IsSunCavity = mvarIsSunCavity
        End Get
        Set(ByVal value As Boolean)
            mvarIsSunCavity = value
        End Set
    End Property

    Public Property Step0Angle() As Double
        Get
            Step0Angle = mvarStep0Angle
        End Get
        Set(ByVal value As Double)
            mvarStep0Angle = value
        End Set
    End Property
    Public Property PortApplicationName() As String
        Get
            PortApplicationName = mvarPortApplicationName
        End Get
        Set(ByVal Value As String)
            mvarPortApplicationName = Value
        End Set
    End Property
    Public Property CavityType() As String
        Get
            CavityType = mvarCavityType
        End Get
        Set(ByVal Value As String)
            mvarCavityType = Value
        End Set
    End Property
    Public Property FootPrintID() As String
        Get
            FootPrintID = mvarFootPrintID
        End Get
        Set(ByVal Value As String)
            mvarFootPrintID = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this does not change FootPrintID; the two are stored separately.
    ''' </summary>
    Public Property IsFootPrint() As Boolean
        Get
            IsFootPrint = mvarIsFootPrint
        End Get
        Set(ByVal Value As Boolean)
            mvarIsFootPrint = Value
        End Set
    End Property

    Public Property CavityID() As String
        Get
            CavityID = mvarCavityID
        End Get
        Set(ByVal Value As String)
            mvarCavityID = Value
        End Set
    End Property


    ''' <summary>
    ''' No CavityName property exists; the cavity is named by its component ID, which CompID reads
    ''' and writes.
    ''' </summary>
    Public Property CompID() As String
        Get

            CompID = mvarCompID
        End Get
        Set(ByVal Value As String)
            mvarCompID = Value
        End Set
    End Property
    Public Property CavityNameInLibrary() As String
        Get
            CavityNameInLibrary = mvarCavityNameInLibrary
        End Get
        Set(ByVal Value As String)
            mvarCavityNameInLibrary = Value
        End Set
    End Property
    Public Property Cavity() As Object
        Get
            Cavity = mvarCavity
        End Get
        Set(ByVal Value As Object)
            mvarCavity = Value
        End Set
    End Property

    Public Property IsXPort() As Boolean
        Get
            IsXPort = mvarIsXPort
        End Get
        Set(ByVal Value As Boolean)
            mvarIsXPort = Value
        End Set
    End Property

    Public Property IsWorkPort() As Boolean
        Get
            IsWorkPort = mvarIsWorkPort
        End Get
        Set(ByVal Value As Boolean)
            mvarIsWorkPort = Value
        End Set
    End Property

    Public Property IsFlange() As Boolean
        Get
            IsFlange = mvarIsFlange
        End Get
        Set(ByVal Value As Boolean)
            mvarIsFlange = Value
        End Set
    End Property

    Public Property CavityTypeForOrifice() As String
        Get
            CavityTypeForOrifice = mvarCavityTypeForOrifice
            '//Used in Cavity Computation for Uniqueness in frmStatus
        End Get
        Set(ByVal Value As String)
            mvarCavityTypeForOrifice = Value
        End Set
    End Property


    ''' <summary>
    ''' Has no access modifier, which in a class makes it Public like the others; it is backed by
    ''' mvarThreadedStep and returns -1 until set.
    ''' </summary>
    Property ThreadedStepIndex() As Short
        Get

            ThreadedStepIndex = mvarThreadedStep
        End Get
        Set(ByVal Value As Short)
            mvarThreadedStep = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns -1 until set; being a Short, it holds only values from -32768 to 32767.
    ''' </summary>
    Property OrificeStartIndex() As Short
        Get

            OrificeStartIndex = mvarOrificeStartIndex
        End Get
        Set(ByVal Value As Short)
            mvarOrificeStartIndex = Value
        End Set
    End Property



    Public Property IsOrificePlug() As Boolean
        Get
            IsOrificePlug = mvarIsOrificePlug
            '//Contains boolean TRUE if the change in interface is due to add/remove of a an Orifice + Plug
        End Get
        Set(ByVal Value As Boolean)
            mvarIsOrificePlug = Value
        End Set
    End Property

    Public Property MergeOrificeNodeID() As String
        Get
            MergeOrificeNodeID = mvarMergeOrificeNodeID
        End Get
        Set(ByVal Value As String)
            mvarMergeOrificeNodeID = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty string; the setter stores any value, Nothing included, without checks.
    ''' </summary>
    Public Property MergeOrificeCavityName() As String
        Get
            MergeOrificeCavityName = mvarMergedOrificeCavityName
            '//Keep track of the orifice whose Cavity needs to be combined with this one
            '//Eventually, the name of that orifice + cavity will get reset to this orifice name
            '//This is to stop changing the cavity names inside eDrawings etc
        End Get
        Set(ByVal Value As String)
            mvarMergedOrificeCavityName = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the name, ID and footprint fields are reset here; CavityType, PortApplicationName and
    ''' CavityNameInLibrary stay Nothing, numbers stay 0 and the step indexes keep -1 from their
    ''' declarations.
    ''' </summary>
    Public Sub New()
        mvarCavity = Nothing
        mvarCompID = ""
        mvarCavityID = ""
        mvarFootPrintID = ""
        mvarIsFootPrint = False
    End Sub
End Class
