Imports Newtonsoft.Json

Module JSONFormatter

    Class Invoice
        Public Property invoiceno As String
        Public Property txval As String
        Public Property rt As String
        Public Property iamt As String

        Public Property hsn_sac As String

        Public Property [desc] As String
        Public Property uqc As String
        Public Property qty As String

        Public Property Product_code As String

        Public Property nil_rtd As String
        Public Property exmpt As String
        Public Property nngst As String

    End Class
    Class Employee_JSON

        Public Property cname As String
        Public Property cemail As String
        Public Property cdi As String
        Public Property inum As String
        Public Property idt As String
        Public Property val As String

        Public Property pos As String
        Public Property rchrg As String
        Public Property self_inum As String
        Public Property is_isd_self_inv As String
        Public Property entry_dt As String
        Public Property etin As String
        Public Property comptxp As String


        Public Property itms As List(Of Invoice)
        Public Class Detail
            Public Property txval As String
            Public Property rt As String

            Public Property iamt As String
            Public Property camt As String
            Public Property samt As String
            Public Property csamt As String

            Public Property hsn_sac As String

            Public Property [desc] As String
            Public Property uqc As String
            Public Property qty As String

            Public Property Product_code As String

            Public Property nil_rtd As String
            Public Property exmpt As String
            Public Property nngst As String
        End Class

    End Class

End Module
