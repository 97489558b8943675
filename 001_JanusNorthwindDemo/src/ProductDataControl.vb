''' <summary>
''' A DataControl over the Products table that passes its base class seven product column names.
''' IsAddNew and UseTabBackground are plain stored flags, and nothing in this class reads them.
''' </summary>
Public Class ProductDataControl
    Inherits DataControl

    Private mIsAddNew As Boolean
    Private mUseTabBackground As Boolean

    Public Sub New()
        MyBase.New("Products", New String() {"ProductName", "QuantityPerUnit", "UnitPrice", "UnitsInStock", "UnitsOnOrder", "ReorderLevel", "Discontinued"})
    End Sub

    Public Property IsAddNew() As Boolean
        Get
            Return mIsAddNew
        End Get
        Set(ByVal value As Boolean)
            mIsAddNew = value
        End Set
    End Property

    Public Property UseTabBackground() As Boolean
        Get
            Return mUseTabBackground
        End Get
        Set(ByVal value As Boolean)
            mUseTabBackground = value
        End Set
    End Property
End Class
