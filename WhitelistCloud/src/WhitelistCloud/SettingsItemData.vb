' Describes typed setting items. The abstract base stores the exact CLR type a setting accepts,
' and each of the five subclasses passes its own type and keeps a typed default that DefaultValue
' returns boxed as Object. ValidateType lets a caller reject a value whose type differs from the
' item's before the value is used.
Imports Newtonsoft.Json.Linq

Namespace WhitelistCloud
Public MustInherit Class SettingsItemData
    Private ReadOnly _type As Type
    Public MustOverride ReadOnly Property DefaultValue As Object

    Protected Sub New(type As Type)
        _type = type
    End Sub

    ''' <summary>
    ''' Compares Type objects with Is, so only an exact match passes; for example, GetType(Long)
    ''' against an Integer item, or a type derived from the stored type, throws ArgumentException.
    ''' </summary>
    Public Sub ValidateType(type As Type)
        If (_type Is type) Then
            Return
        End If
        Throw New ArgumentException("The type of the value does not mach to the setting item type.")
    End Sub
End Class

Public Class StringSettingsData
    Inherits SettingsItemData
    ''' <summary>
    ''' If the argument is omitted, the default is a null String reference.
    ''' </summary>
    Public Sub New(Optional defaultValue As String = Nothing)
        MyBase.New(GetType(String))
        _defaultValue = defaultValue
    End Sub
    Public Overrides ReadOnly Property DefaultValue As Object
        Get
            Return _defaultValue
        End Get
    End Property

    Private _defaultValue As String
End Class

Public Class IntegerSettingsData
    Inherits SettingsItemData
    ''' <summary>
    ''' Nothing converts to 0 for Integer, so an omitted argument gives a default of 0.
    ''' </summary>
    Public Sub New(Optional defaultValue As Integer = Nothing)
        MyBase.New(GetType(Integer))
        _defaultValue = defaultValue
    End Sub
    Public Overrides ReadOnly Property DefaultValue As Object
        Get
            Return _defaultValue
        End Get
    End Property

    Private _defaultValue As Integer
End Class

Public Class BooleanSettingsData
    Inherits SettingsItemData
    ''' <summary>
    ''' An omitted argument gives a default of False.
    ''' </summary>
    Public Sub New(Optional defaultValue As Boolean = Nothing)
        MyBase.New(GetType(Boolean))
        _defaultValue = defaultValue
    End Sub
    Public Overrides ReadOnly Property DefaultValue As Object
        Get
            Return _defaultValue
        End Get
    End Property

    Private _defaultValue As Boolean
End Class

Public Class DateSettingsData
    Inherits SettingsItemData
    ''' <summary>
    ''' Nothing for DateTime is DateTime.MinValue, and that becomes the default when the argument is
    ''' omitted.
    ''' </summary>
    Public Sub New(Optional defaultValue As DateTime = Nothing)
        MyBase.New(GetType(DateTime))
        _defaultValue = defaultValue
    End Sub
    Public Overrides ReadOnly Property DefaultValue As Object
        Get
            Return _defaultValue
        End Get
    End Property

    Private _defaultValue As DateTime
End Class

Public Class DoubleSettingsData
    Inherits SettingsItemData
    ''' <summary>
    ''' An omitted argument gives a default of 0.0.
    ''' </summary>
    Public Sub New(Optional defaultValue As Double = Nothing)
        MyBase.New(GetType(Double))
        _defaultValue = defaultValue
    End Sub
    Public Overrides ReadOnly Property DefaultValue As Object
        Get
            Return _defaultValue
        End Get
    End Property

    Private _defaultValue As Double
End Class
End Namespace
