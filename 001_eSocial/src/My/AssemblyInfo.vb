<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("eSocial.Tests")>
