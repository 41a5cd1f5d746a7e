' Holds one file's whitelist record as a data contract in which every property is a DataMember: a
' timestamp, file identity, integer flags and scores, user feedback, the machine, and an analyst
' verdict. The constructor is the only code here that sets TimeStamp, User and ManualVerdictDate,
' whose setters are private. It also normalizes input: a MinValue timestamp becomes the current
' UTC time and null strings become String.Empty. The other properties are read/write, though
' FilePublisher and FileSize can be set only within the assembly or by subclasses. Dispose only
' sets a flag.
Imports System.Runtime.Serialization
Imports Newtonsoft.Json


Namespace WhitelistCloud
''' <summary>
''' DataContractSerializer creates objects without running a constructor. A deserialized item
''' therefore gets none of the constructor's substitutions, and a missing string member stays null.
''' </summary>
<DataContract()>
Public Class WhitelistItem
    Implements IDisposable

    ''' <summary>
    ''' Takes all 21 values by position. Many neighbouring parameters share a type (Integer, Double,
    ''' String), so swapped arguments still compile.
    ''' </summary>
    Public Sub New(_TimeStamp As DateTime, _ValidFile As Integer, _TrustedFile As Integer, _SafeFile As Integer, _FileName As String, _FilePath As String, _FileHash As String, _FilePublisher As String, _FileSize As ULong, _SmartScreenResult As Integer, _Algorithm1Probability As Double, _Algorithm2Probability As Double, _Algorithm3Probability As Double, _VoodooAiComposite As Double, _User As String, _UserManuallyAllowed As Integer, _UserFalsePositive As Integer, _MachineID As Integer, _ManualVerdict As Integer, _ManualVerdictDate As DateTime, _MalwareAnalyst As String)
        ' Comparing a DateTime with Nothing tests for DateTime.MinValue. Both an omitted timestamp
        ' and an explicit MinValue are therefore replaced by the current UTC time.
        If _TimeStamp = Nothing Then
            Me.TimeStamp = DateTime.UtcNow
        Else
            Me.TimeStamp = _TimeStamp
        End If
        Me.ValidFile = _ValidFile
        Me.TrustedFile = _TrustedFile
        Me.SafeFile = _SafeFile
        ' IsNothing is True only for a null reference, so an empty string is kept as it is. Each
        ' string argument below follows the same rule, so every string property starts non-null.
        If IsNothing(_FileName) Then
            Me.FileName = String.Empty
        Else
            Me.FileName = _FileName
        End If
        If IsNothing(_FilePath) Then
            Me.FilePath = String.Empty
        Else
            Me.FilePath = _FilePath
        End If
        If IsNothing(_FileHash) Then
            Me.FileHash = String.Empty
        Else
            Me.FileHash = _FileHash
        End If
        If IsNothing(_FilePublisher) Then
            Me.FilePublisher = String.Empty
        Else
            Me.FilePublisher = _FilePublisher
        End If
        Me.FileSize = _FileSize
        Me.SmartScreenResult = _SmartScreenResult
        ' The three probabilities and the composite are stored without any range check.
        Me.Algorithm1Probability = _Algorithm1Probability
        Me.Algorithm2Probability = _Algorithm2Probability
        Me.Algorithm3Probability = _Algorithm3Probability
        Me.VoodooAiComposite = _VoodooAiComposite
        If IsNothing(_User) Then
            Me.User = String.Empty
        Else
            Me.User = _User
        End If
        Me.UserManuallyAllowed = _UserManuallyAllowed
        Me.UserFalsePositive = _UserFalsePositive
        Me.MachineID = _MachineID
        Me.ManualVerdict = _ManualVerdict
        ' Unlike TimeStamp, no substitution is made here, so an unset verdict date stays
        ' DateTime.MinValue.
        Me.ManualVerdictDate = _ManualVerdictDate
        If IsNothing(_MalwareAnalyst) Then
            Me.MalwareAnalyst = String.Empty
        Else
            Me.MalwareAnalyst = _MalwareAnalyst
        End If
    End Sub

    ''' <summary>
    ''' Backing fields for the properties below. DataMember is placed on the properties, so
    ''' serialization goes through their accessors.
    ''' </summary>
    Private m_TimeStamp As DateTime
    Private m_ValidFile As Integer
    Private m_TrustedFile As Integer
    Private m_SafeFile As Integer
    Private m_FileName As String
    Private m_FilePath As String
    Private m_FileHash As String
    Private m_FilePublisher As String
    Private m_FileSize As ULong
    Private m_SmartScreenResult As Integer
    Private m_Algorithm1Probability As Double
    Private m_Algorithm2Probability As Double
    Private m_Algorithm3Probability As Double
    Private m_VoodooAiComposite As Double
    Private m_User As String
    Private m_UserManuallyAllowed As Integer
    Private m_UserFalsePositive As Integer
    Private m_MachineID As Integer
    Private m_ManualVerdict As Integer
    Private m_ManualVerdictDate As DateTime
    Private m_MalwareAnalyst As String

    ''' <summary>
    ''' Only code inside this class can set TimeStamp. DataContractSerializer can still populate it,
    ''' because DataMember works with non-public setters.
    ''' </summary>
    <DataMember()>
    Public Property TimeStamp As DateTime
        Get
            Return m_TimeStamp
        End Get
        Private Set(value As DateTime)
            m_TimeStamp = value
        End Set
    End Property

    <DataMember()>
    Public Property ValidFile As Integer
        Get
            Return m_ValidFile
        End Get
        Set(value As Integer)
            m_ValidFile = value
        End Set
    End Property

    <DataMember()>
    Public Property TrustedFile As Integer
        Get
            Return m_TrustedFile
        End Get
        Set(value As Integer)
            m_TrustedFile = value
        End Set
    End Property

    <DataMember()>
    Public Property SafeFile As Integer
        Get
            Return m_SafeFile
        End Get
        Set(value As Integer)
            m_SafeFile = value
        End Set
    End Property

    <DataMember()>
    Public Property FileName As String
        Get
            Return m_FileName
        End Get
        Set(value As String)
            m_FileName = value
        End Set
    End Property

    <DataMember()>
    Public Property FilePath As String
        Get
            Return m_FilePath
        End Get
        Set(value As String)
            m_FilePath = value
        End Set
    End Property

    <DataMember()>
    Public Property FileHash As String
        Get
            Return m_FileHash
        End Get
        Set(value As String)
            m_FileHash = value
        End Set
    End Property

    ''' <summary>
    ''' FilePublisher and FileSize have Protected Friend setters, so other assemblies can set them
    ''' only from a derived class.
    ''' </summary>
    <DataMember()>
    Public Property FilePublisher As String
        Get
            Return m_FilePublisher
        End Get
        Protected Friend Set(value As String)
            m_FilePublisher = value
        End Set
    End Property

    <DataMember()>
    Public Property FileSize As ULong
        Get
            Return m_FileSize
        End Get
        Protected Friend Set(value As ULong)
            m_FileSize = value
        End Set
    End Property

    <DataMember()>
    Public Property SmartScreenResult As Integer
        Get
            Return m_SmartScreenResult
        End Get
        Set(value As Integer)
            m_SmartScreenResult = value
        End Set
    End Property

    <DataMember()>
    Public Property Algorithm1Probability As Double
        Get
            Return m_Algorithm1Probability
        End Get
        Set(value As Double)
            m_Algorithm1Probability = value
        End Set
    End Property

    <DataMember()>
    Public Property Algorithm2Probability As Double
        Get
            Return m_Algorithm2Probability
        End Get
        Set(value As Double)
            m_Algorithm2Probability = value
        End Set
    End Property

    <DataMember()>
    Public Property Algorithm3Probability As Double
        Get
            Return m_Algorithm3Probability
        End Get
        Set(value As Double)
            m_Algorithm3Probability = value
        End Set
    End Property

    <DataMember()>
    Public Property VoodooAiComposite As Double
        Get
            Return m_VoodooAiComposite
        End Get
        Set(value As Double)
            m_VoodooAiComposite = value
        End Set
    End Property

    ''' <summary>
    ''' The private setter fixes User at construction.
    ''' </summary>
    <DataMember()>
    Public Property User As String
        Get
            Return m_User
        End Get
        Private Set(value As String)
            m_User = value
        End Set
    End Property

    <DataMember()>
    Public Property UserManuallyAllowed As Integer
        Get
            Return m_UserManuallyAllowed
        End Get
        Set(value As Integer)
            m_UserManuallyAllowed = value
        End Set
    End Property

    <DataMember()>
    Public Property UserFalsePositive As Integer
        Get
            Return m_UserFalsePositive
        End Get
        Set(value As Integer)
            m_UserFalsePositive = value
        End Set
    End Property

    <DataMember()>
    Public Property MachineID As Integer
        Get
            Return m_MachineID
        End Get
        Set(value As Integer)
            m_MachineID = value
        End Set
    End Property

    <DataMember()>
    Public Property ManualVerdict As Integer
        Get
            Return m_ManualVerdict
        End Get
        Set(value As Integer)
            m_ManualVerdict = value
        End Set
    End Property

    ''' <summary>
    ''' The verdict date is fixed at construction, while ManualVerdict itself stays publicly
    ''' settable.
    ''' </summary>
    <DataMember()>
    Public Property ManualVerdictDate As DateTime
        Get
            Return m_ManualVerdictDate
        End Get
        Private Set(value As DateTime)
            m_ManualVerdictDate = value
        End Set
    End Property

    <DataMember()>
    Public Property MalwareAnalyst As String
        Get
            Return m_MalwareAnalyst
        End Get
        Set(value As String)
            m_MalwareAnalyst = value
        End Set
    End Property

    ''' <summary>
    ''' The class holds no unmanaged resources and declares no finalizer, so Dispose only marks the
    ''' instance.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Only records the first call, so later calls return at once.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If _disposed Then Return

        _disposed = True
    End Sub

    Private _disposed As Boolean = False
End Class
End Namespace
