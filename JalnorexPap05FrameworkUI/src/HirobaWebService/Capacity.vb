Namespace HirobaWebService

    ''' <summary>
    ''' 容量情報。CapacityEx から CustomerBox_* の組を除いたもの。
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class Capacity
        Inherits ResponseBase

        ''' <summary>
        ''' XmlSerializer writes the public properties, not these private fields, so the element
        ''' names come from Max_Size and Used_Size.
        ''' </summary>
        Private max_SizeField As Long

        Private used_SizeField As Long

        '''<remarks/>
        Public Property Max_Size() As Long
            Get
                ' Both properties only read and write their fields, with no range check; Long
                ' holds values beyond the Int32 limit.
                Return Me.max_SizeField
            End Get
            Set
                Me.max_SizeField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Used_Size() As Long
            Get
                Return Me.used_SizeField
            End Get
            Set
                Me.used_SizeField = value
            End Set
        End Property
    End Class

End Namespace
