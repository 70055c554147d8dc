Namespace My.Resources
    ''' <summary>Typed access to Resources.resx, as the My Project designer writes it: one property per entry.</summary>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("Revit.GARRILOR.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Default_Revit_Keynotes As String
            Get
                Return ResourceManager.GetString("Default_Revit_Keynotes")
            End Get
        End Property

        ''' <summary>The default view and sheet creator workbook.</summary>
        Friend ReadOnly Property View_And_Sheet_Creator_Data As Byte()
            Get
                Return CType(ResourceManager.GetObject("View_And_Sheet_Creator_Data"), Byte())
            End Get
        End Property
        ''' <summary>The default manage views, sheets and worksets workbook.</summary>
        Friend ReadOnly Property ManageViews As Byte()
            Get
                Return CType(ResourceManager.GetObject("ManageViews"), Byte())
            End Get
        End Property
        ''' <summary>The default rooms to create workbook.</summary>
        Friend ReadOnly Property RoomsToCreate As Byte()
            Get
                Return CType(ResourceManager.GetObject("RoomsToCreate"), Byte())
            End Get
        End Property
        ''' <summary>The default templates file (.rfps) of the family parameter scheduler.</summary>
        Friend ReadOnly Property ParameterSchedulerTemplates As Byte()
            Get
                Return CType(ResourceManager.GetObject("ParameterSchedulerTemplates"), Byte())
            End Get
        End Property
        Friend ReadOnly Property Electrical_Fixture_Tag__G_ As Byte()
            Get
                Return CType(ResourceManager.GetObject("Electrical_Fixture_Tag__G_"), Byte())
            End Get
        End Property

        ''' <summary>The default Element Tagger presets file.</summary>
        Friend ReadOnly Property ElementTaggerTemplates As Byte()
            Get
                Return CType(ResourceManager.GetObject("ElementTaggerTemplates"), Byte())
            End Get
        End Property
        Friend ReadOnly Property Export_Revit_Info_and_Element_Parameter_Value As String
            Get
                Return ResourceManager.GetString("Export_Revit_Info_and_Element_Parameter_Value")
            End Get
        End Property
        Friend ReadOnly Property Delete_In_Place_Families As String
            Get
                Return ResourceManager.GetString("Delete_In_Place_Families")
            End Get
        End Property
        Friend ReadOnly Property Export_List_of_Imported_CAD_Not_Linked As String
            Get
                Return ResourceManager.GetString("Export_List_of_Imported_CAD_Not_Linked")
            End Get
        End Property
        Friend ReadOnly Property Select_Elements_in_View_Located_Below_1_Foot As String
            Get
                Return ResourceManager.GetString("Select_Elements_in_View_Located_Below_1_Foot")
            End Get
        End Property
        Friend ReadOnly Property OverrideCADLayerStyles As String
            Get
                Return ResourceManager.GetString("OverrideCADLayerStyles")
            End Get
        End Property
        Friend ReadOnly Property AddRevisionsToModel As String
            Get
                Return ResourceManager.GetString("AddRevisionsToModel")
            End Get
        End Property
        Friend ReadOnly Property ImportCAD_Details_FolderSelect As String
            Get
                Return ResourceManager.GetString("ImportCAD_Details_FolderSelect")
            End Get
        End Property
        Friend ReadOnly Property ConcatenateParameters As String
            Get
                Return ResourceManager.GetString("ConcatenateParameters")
            End Get
        End Property
    End Module
End Namespace
