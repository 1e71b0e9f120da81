' Stands in for the QR code toolkit and reports assemblies, and the program's own data/UI namespaces, which the code only names in Imports.
Namespace Global.MessagingToolkit.QRCode.Codec.Util
End Namespace
Namespace Global.Reports.Conexao
End Namespace
Namespace DAL
End Namespace
Namespace caixabd
End Namespace
Namespace UI
End Namespace
Namespace DalTextos
End Namespace
