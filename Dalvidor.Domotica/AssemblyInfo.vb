Imports System.Reflection
Imports System.Runtime.InteropServices

' Le informazioni generali relative a un assembly sono controllate dal seguente 
' insieme di attributi. Modificare i valori di questi attributi per modificare le informazioni
' associate a un assembly.

' Rivedere i valori degli attributi dell'assembly
<Assembly: AssemblyTitle("Dalvidor.Domotica")> 
<Assembly: AssemblyDescription("Classi principali gestione immobile")> 
<Assembly: AssemblyCompany("")> 
<Assembly: AssemblyProduct("")> 
<Assembly: AssemblyCopyright("Copyright ©  2010, 2011")> 
<Assembly: AssemblyTrademark("")> 

<Assembly: CLSCompliant(True)> 

'Il seguente GUID viene utilizzato per identificare l'ID della libreria dei tipi se questo progetto viene esposto a COM
<Assembly: Guid("c28918b1-e423-4f15-8a9e-9b07287a2282")> 

' Le informazioni sulla versione di un assembly sono costituite dai seguenti quattro valori:
'
'Versione principale
'      Versione secondaria 
'      Numero di build
'     Revisione
'
' È possibile specificare tutti i valori oppure è possibile impostare valori predefiniti per la
' revisione e il numero di build utilizzando l'asterisco '*'.

<Assembly: AssemblyVersion("1.1101.14.0")> 
<Assembly: AssemblyFileVersion("1.1101.14.0")> 
