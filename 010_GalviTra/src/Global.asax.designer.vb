Option Strict Off
Option Explicit On 

Partial Class [Global]
    Inherits System.Web.HttpApplication
End Class
