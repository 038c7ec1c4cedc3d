Namespace SybeTor
''' <summary>
''' Form for choosing a payment service; setup must run before either button is clicked, because
''' both click handlers read the order reference and month count it stores.
''' </summary>
Public Class select_payment
    Private orderRef As String
    Private orderMonths As String
    Private garrofenUrl As String
    Private paypalurl As String
    Private libertyreserveurl As String

    Private Sub select_payment_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Label1.Text = My.Resources.PaymentMethod

    End Sub

    ''' <summary>
    ''' Stores the values the button handlers read later; a payment link is chosen only when the
    ''' month count is exactly "1", "6" or "12".
    ''' </summary>
    Public Sub setup(orderreference As String, order_months As String, serviceUrl As String)

        Me.orderRef = orderreference
        Me.orderMonths = order_months
        Me.garrofenUrl = serviceUrl

    End Sub

    Private Sub Paypal_Button_Click(sender As Object, e As EventArgs) Handles Paypal_Button.Click

        Dim outputUrl As String

        outputUrl = ""

        ' Each month count maps to its own product code, and the order reference becomes the user
        ' query value, e.g. "6" with reference "A1" gives code=VPN-WINDOWS-6MONTHS&user=A1.
        If (Me.orderMonths = "1") Then

            outputUrl = "https://payments.example:8443/paypalpayment.php?code=VPN-WINDOWS-1MONTH&user=" & Me.orderRef

        End If

        If (Me.orderMonths = "6") Then

            outputUrl = "https://payments.example:8443/paypalpayment.php?code=VPN-WINDOWS-6MONTHS&user=" & Me.orderRef

        End If

        If (Me.orderMonths = "12") Then

            outputUrl = "https://payments.example:8443/paypalpayment.php?code=VPN-WINDOWS-12MONTHS&user=" & Me.orderRef

        End If

        ' Process.Start opens the URL in the default browser, then the form closes.
        Process.Start(outputUrl)

        Me.Close()

    End Sub

    Private Sub Liberty_Button_Click(sender As Object, e As EventArgs) Handles Liberty_Button.Click

        Dim outputUrl As String

        outputUrl = ""

        ' Same month mapping as the PayPal handler, but the price goes in the query instead of a
        ' product code: 2.99, 14.99 or 19.99 LRUSD, with the order reference as merchant
        ' reference.
        If (Me.orderMonths = "1") Then

            outputUrl = "https://sci.libertyreserve.com/en?lr_acc=LR_ACCOUNT_ID&lr_amnt=2.99&lr_currency=LRUSD&lr_merchant_ref=" & Me.orderRef & "&lr_success_url=https://secure.example/sybetor_libertyreservereturn.php&lr_success_url_method=POST&lr_fail_url=http://www.homepage.example&lr_fail_url_method=GET"

        End If

        If (Me.orderMonths = "6") Then

            outputUrl = "https://sci.libertyreserve.com/en?lr_acc=LR_ACCOUNT_ID&lr_amnt=14.99&lr_currency=LRUSD&lr_merchant_ref=" & Me.orderRef & "&lr_success_url=https://secure.example/sybetor_libertyreservereturn.php&lr_success_url_method=POST&lr_fail_url=http://www.homepage.example&lr_fail_url_method=GET"

        End If

        If (Me.orderMonths = "12") Then

            outputUrl = "https://sci.libertyreserve.com/en?lr_acc=LR_ACCOUNT_ID&lr_amnt=19.99&lr_currency=LRUSD&lr_merchant_ref=" & Me.orderRef & "&lr_success_url=https://secure.example/sybetor_libertyreservereturn.php&lr_success_url_method=POST&lr_fail_url=http://www.homepage.example&lr_fail_url_method=GET"

        End If

        Process.Start(outputUrl)

        Me.Close()
    End Sub
End Class
End Namespace
