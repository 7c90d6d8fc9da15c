' Defines a family of data access exceptions that all derive from DataAccessLayerException, so one
' Catch of the base type also catches every subclass. Each class only passes the three usual
' constructor forms (none, message, and message with inner exception) to its base and adds no
' state. A handler that needs to react to one kind of failure must catch that subclass before it
' catches the base.
Option Compare Binary
Option Explicit On
Option Strict On
Option Infer Off

''' <summary>
''' The base of this hierarchy; it derives directly from Exception.
''' </summary>
Public Class DataAccessLayerException
    Inherits Exception


    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

End Class


''' <summary>
''' A subtype for unique constraint failures.
''' </summary>
Public Class DataAccessLayerUniqueConstraintException
    Inherits DataAccessLayerException


    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

End Class


''' <summary>
''' A subtype for login failures.
''' </summary>
Public Class DataAccessLayerLoginException
    Inherits DataAccessLayerException


    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

End Class


''' <summary>
''' A subtype for foreign key failures.
''' </summary>
Public Class DataAccessLayerForeignKeyException
    Inherits DataAccessLayerException


    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

End Class


''' <summary>
''' A subtype for deadlock failures.
''' </summary>
Public Class DataAccessLayerDeadLockException
    Inherits DataAccessLayerException


    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

End Class
