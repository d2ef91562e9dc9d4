Namespace My.Resources
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")>  _
    Friend Class res_en_GB
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("RepLib.res_en-GB", GetType(res_en_GB).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property btnCancel() As String
            Get
                Return ResourceManager.GetString("btnCancel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property btnCancel2() As String
            Get
                Return ResourceManager.GetString("btnCancel2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property folderbrowser() As String
            Get
                Return ResourceManager.GetString("folderbrowser", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property lbl1_1() As String
            Get
                Return ResourceManager.GetString("lbl1_1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property lbl1_2() As String
            Get
                Return ResourceManager.GetString("lbl1_2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property lbl1_3() As String
            Get
                Return ResourceManager.GetString("lbl1_3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property lbl1_4() As String
            Get
                Return ResourceManager.GetString("lbl1_4", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property lbl1_5() As String
            Get
                Return ResourceManager.GetString("lbl1_5", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property lbl1_6() As String
            Get
                Return ResourceManager.GetString("lbl1_6", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property lbl1_7() As String
            Get
                Return ResourceManager.GetString("lbl1_7", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property lbl1_8() As String
            Get
                Return ResourceManager.GetString("lbl1_8", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property lbl1_9() As String
            Get
                Return ResourceManager.GetString("lbl1_9", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property lbl2_1() As String
            Get
                Return ResourceManager.GetString("lbl2_1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property lbl2_2() As String
            Get
                Return ResourceManager.GetString("lbl2_2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property lbl2_3() As String
            Get
                Return ResourceManager.GetString("lbl2_3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property lbl2_4() As String
            Get
                Return ResourceManager.GetString("lbl2_4", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property lbl2_5() As String
            Get
                Return ResourceManager.GetString("lbl2_5", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property lbl2_6() As String
            Get
                Return ResourceManager.GetString("lbl2_6", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property lbl2_7() As String
            Get
                Return ResourceManager.GetString("lbl2_7", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property lbl2_8() As String
            Get
                Return ResourceManager.GetString("lbl2_8", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgbox1_1() As String
            Get
                Return ResourceManager.GetString("msgbox1_1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgbox1_2() As String
            Get
                Return ResourceManager.GetString("msgbox1_2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgbox1_3() As String
            Get
                Return ResourceManager.GetString("msgbox1_3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgbox1_4() As String
            Get
                Return ResourceManager.GetString("msgbox1_4", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgbox2_1() As String
            Get
                Return ResourceManager.GetString("msgbox2_1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgbox2_2() As String
            Get
                Return ResourceManager.GetString("msgbox2_2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgbox2_3() As String
            Get
                Return ResourceManager.GetString("msgbox2_3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgbox3_1() As String
            Get
                Return ResourceManager.GetString("msgbox3_1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLibDat1() As String
            Get
                Return ResourceManager.GetString("tmpLibDat1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLibDat2() As String
            Get
                Return ResourceManager.GetString("tmpLibDat2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLibDat3() As String
            Get
                Return ResourceManager.GetString("tmpLibDat3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLibDat4() As String
            Get
                Return ResourceManager.GetString("tmpLibDat4", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLibDatLog1() As String
            Get
                Return ResourceManager.GetString("tmpLibDatLog1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLibDatLog2() As String
            Get
                Return ResourceManager.GetString("tmpLibDatLog2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLibDatLog3() As String
            Get
                Return ResourceManager.GetString("tmpLibDatLog3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLibSys1() As String
            Get
                Return ResourceManager.GetString("tmpLibSys1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLibSys2() As String
            Get
                Return ResourceManager.GetString("tmpLibSys2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLibSys3() As String
            Get
                Return ResourceManager.GetString("tmpLibSys3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLibSysLog1() As String
            Get
                Return ResourceManager.GetString("tmpLibSysLog1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLibSysLog2() As String
            Get
                Return ResourceManager.GetString("tmpLibSysLog2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLibSysLog3() As String
            Get
                Return ResourceManager.GetString("tmpLibSysLog3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLog1() As String
            Get
                Return ResourceManager.GetString("tmpLog1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLog10() As String
            Get
                Return ResourceManager.GetString("tmpLog10", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLog11() As String
            Get
                Return ResourceManager.GetString("tmpLog11", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLog12() As String
            Get
                Return ResourceManager.GetString("tmpLog12", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLog13() As String
            Get
                Return ResourceManager.GetString("tmpLog13", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLog14() As String
            Get
                Return ResourceManager.GetString("tmpLog14", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLog15() As String
            Get
                Return ResourceManager.GetString("tmpLog15", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLog16() As String
            Get
                Return ResourceManager.GetString("tmpLog16", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLog17() As String
            Get
                Return ResourceManager.GetString("tmpLog17", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLog2() As String
            Get
                Return ResourceManager.GetString("tmpLog2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLog3() As String
            Get
                Return ResourceManager.GetString("tmpLog3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLog4() As String
            Get
                Return ResourceManager.GetString("tmpLog4", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLog5() As String
            Get
                Return ResourceManager.GetString("tmpLog5", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLog6() As String
            Get
                Return ResourceManager.GetString("tmpLog6", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLog7() As String
            Get
                Return ResourceManager.GetString("tmpLog7", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLog8() As String
            Get
                Return ResourceManager.GetString("tmpLog8", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property tmpLog9() As String
            Get
                Return ResourceManager.GetString("tmpLog9", resourceCulture)
            End Get
        End Property
    End Class
    
End Namespace
