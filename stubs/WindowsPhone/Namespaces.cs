// Stand-in for the Windows Phone 7.1 runtime: namespaces that the project's files import.
namespace System.Windows { }
