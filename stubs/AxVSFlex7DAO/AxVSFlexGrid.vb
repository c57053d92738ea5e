' Stand-in for AxVSFlexGrid, the ActiveX wrapper of the outside grid control VSFlexGrid 7 (not to be
' had): a plain grid over the ComponentOne classic grid stand-in, which already keeps the cells,
' rows, columns, outline and styles under the same names. Added here are the column data type as the
' control's type numbers, the collapsed state as the control's setting, the files it saves and loads
' (tab-separated text with the fixed cells), and GetOcx, which gives the grid itself.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic

Namespace AxVSFlex7DAO

    Public Class AxVSFlexGridBase
        Inherits C1FlexGridClassic

        Private ReadOnly dataTypes As New Dictionary(Of Integer, VSFlex7DAO.DataTypeSettings)

        Public Shadows Property ColDataType(col As Integer) As VSFlex7DAO.DataTypeSettings
            Get
                Dim dataType As VSFlex7DAO.DataTypeSettings = VSFlex7DAO.DataTypeSettings.flexDTString
                dataTypes.TryGetValue(col, dataType)
                Return dataType
            End Get
            Set(value As VSFlex7DAO.DataTypeSettings)
                dataTypes(col) = value
                Select Case value
                    Case VSFlex7DAO.DataTypeSettings.flexDTInteger
                        MyBase.ColDataType(col) = GetType(Integer)
                    Case VSFlex7DAO.DataTypeSettings.flexDTDouble
                        MyBase.ColDataType(col) = GetType(Double)
                    Case VSFlex7DAO.DataTypeSettings.flexDTCurrency, VSFlex7DAO.DataTypeSettings.flexDTDecimal
                        MyBase.ColDataType(col) = GetType(Decimal)
                    Case VSFlex7DAO.DataTypeSettings.flexDTBoolean
                        MyBase.ColDataType(col) = GetType(Boolean)
                    Case Else
                        MyBase.ColDataType(col) = GetType(String)
                End Select
            End Set
        End Property

        Public Shadows Property IsCollapsed(row As Integer) As VSFlex7DAO.CollapsedSettings
            Get
                Return If(MyBase.IsCollapsed(row), VSFlex7DAO.CollapsedSettings.flexOutlineCollapsed, VSFlex7DAO.CollapsedSettings.flexOutlineExpanded)
            End Get
            Set(value As VSFlex7DAO.CollapsedSettings)
                MyBase.IsCollapsed(row) = (value = VSFlex7DAO.CollapsedSettings.flexOutlineCollapsed)
            End Set
        End Property

    End Class

    Public Class AxVSFlexGrid
        Inherits AxVSFlexGridBase

        ''' <summary>The column data type as the accessor method that callers name directly.</summary>
        Public Shadows Sub set_ColDataType(col As Integer, value As VSFlex7DAO.DataTypeSettings)
            ColDataType(col) = value
        End Sub

        Public Function GetOcx() As Object
            Return Me
        End Function

        Public Overloads Sub LoadGrid(fileName As String, settings As VSFlex7DAO.SaveLoadSettings)
            LoadGrid(fileName, FileFormatEnum.TextTab, FileFlags.IncludeFixedCells)
        End Sub

        Public Overloads Sub SaveGrid(fileName As String, settings As VSFlex7DAO.SaveLoadSettings, Optional fixedCells As Boolean = True)
            SaveGrid(fileName, FileFormatEnum.TextTab, If(fixedCells, FileFlags.IncludeFixedCells, FileFlags.None))
        End Sub

    End Class

End Namespace
