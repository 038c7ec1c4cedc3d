' The button controls that Form1 and select_payment place: each a plain Button in its own namespace.

Namespace Facebook_Button
    ''' <summary>
    ''' Each class here only derives from Button and adds no members or overrides, so every instance
    ''' behaves exactly like a plain Button. Its text, image, size and click handling all come from
    ''' the code that creates and places it. Having one type per button lets each be declared by its
    ''' own name, and in nearly every case the namespace matches the class, giving full names such
    ''' as Twitter_Button.Twitter_Button.
    ''' </summary>
    Public Class Facebook_button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Twitter_Button
    Public Class Twitter_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Info_Button
    Public Class Info_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace VoipOneClick_Button
    Public Class VoipOneClick_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Canada_Button
    Public Class Canada_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Egypt_Button
    Public Class Egypt_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace France_Button
    Public Class France_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace HongKong_Button
    Public Class HongKong_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Italy_Button
    Public Class Italy_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace India_Button
    Public Class India_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Turkey_Button
    Public Class Turkey_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Swiss_Button
    Public Class Swiss_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Sweden_Button
    Public Class Sweden_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Spain_Button
    Public Class Spain_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Singapore_Button
    Public Class Singapore_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Russia_Button
    Public Class Russia_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Random_Button
    Public Class Random_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Netherlands_Button
    Public Class Netherlands_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Australia_Button
    Public Class Australia_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace United_Kingdoom_Button
    ''' <summary>
    ''' The namespace and class share this exact spelling, so any reference to the type, in code or
    ''' in a designer file, must use it as written.
    ''' </summary>
    Public Class United_Kingdoom_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace ClassLibrary1
    ''' <summary>
    ''' Unlike its neighbours, this class sits in namespace ClassLibrary1, so its full name is
    ''' ClassLibrary1.United_States_Button and not a namespace named after the class.
    ''' </summary>
    Public Class United_States_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace buy1month
    ''' <summary>
    ''' The namespace and class share the lowercase name buy1month, so the full name is
    ''' buy1month.buy1month.
    ''' </summary>
    Public Class buy1month
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Germany_Button
    Public Class Germany_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Japan_button
    ''' <summary>
    ''' The namespace ends in a lowercase b while the class ends in a capital B; Visual Basic names
    ''' are not case-sensitive, so both spellings resolve to the same type from VB code.
    ''' </summary>
    Public Class Japan_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Romania_Button
    ''' <summary>
    ''' The class is Romanian_Button but its namespace is Romania_Button, so the two names differ by
    ''' more than the leading namespace.
    ''' </summary>
    Public Class Romanian_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Stop_Button_new
    ''' <summary>
    ''' The class STOP_Button lives in namespace Stop_Button_new, whose name differs from the class.
    ''' </summary>
    Public Class STOP_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Luxembourg
    ''' <summary>
    ''' Full name Luxembourg.Luxembourg_Btn; the namespace has no suffix and the class uses Btn.
    ''' </summary>
    Public Class Luxembourg_Btn
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Bulgaria_Button
    Public Class Bulgaria_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Mail1Click_ButtonLink
    ''' <summary>
    ''' The class Mail1Click_Button lives in namespace Mail1Click_ButtonLink.
    ''' </summary>
    Public Class Mail1Click_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Czech_Rep
    ''' <summary>
    ''' Full name Czech_Rep.Czech_Btn; neither part follows the Country_Button pattern.
    ''' </summary>
    Public Class Czech_Btn
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Panama_BTN
    ''' <summary>
    ''' From here through Iceland the namespaces end in _BTN while the classes end in _Button, e.g.
    ''' Panama_BTN.Panama_Button.
    ''' </summary>
    Public Class Panama_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Hungary_BTN
    Public Class Hungary_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Austria_BTN
    Public Class Austria_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Chile_BTN
    Public Class Chile_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Poland_BTN
    Public Class Poland_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Iceland_BTN
    Public Class Iceland_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Paypal_button
    ''' <summary>
    ''' The namespace is Paypal_button with a lowercase b, the class Paypal_Button.
    ''' </summary>
    Public Class Paypal_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace

Namespace Liberty_reserve_button
    ''' <summary>
    ''' The class Liberty_Button sits in namespace Liberty_reserve_button, whose name is longer than
    ''' the class.
    ''' </summary>
    Public Class Liberty_Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace
