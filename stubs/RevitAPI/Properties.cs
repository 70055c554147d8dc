// Stand-in assembly settings: the host program reaches the model store's internals.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("RevitHost")]
