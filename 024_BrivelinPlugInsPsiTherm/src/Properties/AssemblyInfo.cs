using System.Runtime.CompilerServices;

// The tests calculate a detail through its own (internal) calculation path.
[assembly: InternalsVisibleTo("Brivelin.PlugIns.PsiTherm.Tests")]
