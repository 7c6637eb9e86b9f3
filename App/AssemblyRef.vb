''' <summary>
''' Names of referenced assemblies
''' </summary>
Friend Class AssemblyRef
	''' <summary>
	''' Dotted base name used to look up string resources, without a culture suffix or file
	''' extension.
	''' </summary>
	Public Const BaseResourceName              As String = "Infragistics.Win.UltraWinGrid.strings"

	Private Const AssemblyPrefix               As String = "Pelvalio"
	''' <summary>
	''' Full assembly display name: the name, version, culture and public key token must all match
	''' the strong-named assembly for a load by this string to succeed.
	''' </summary>
	Public Const Design                        As String = "Pelvalio.Win.UltraWinGrid.v6.2.Design, Version=6.2.20062.1045, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb"
	Public Const FormulaBuilderDesign          As String = "Pelvalio.Win.UltraWinCalcManager.v6.2.FormulaBuilder, Version=6.2.20062.1045, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb"
	''' <summary>
	''' Holds only the simple name, with no version or key, and has the same text as AssemblyName.
	''' </summary>
	Friend Const BinderAssemblyName As String = "Pelvalio.Win.UltraWinGrid.v6.2"

	Friend Const AssemblyName As String = "Pelvalio.Win.UltraWinGrid.v6.2"
	Friend Const AssemblyProduct As String = "Pelvalio.Win.UltraWinGrid"
	Friend Const AssemblyDescriptionBase As String = "Infragistics UltraGrid control class library"
	Friend Const Configuration As String = "Release"
	Friend Const ProductTitleSuffix As String = ""
End Class
