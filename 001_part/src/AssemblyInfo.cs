using System.Runtime.CompilerServices;

// XorCipher is internal: the example and the tests reach it.
[assembly: InternalsVisibleTo( "AdminToolExample" )]
[assembly: InternalsVisibleTo( "AdminTool.Tests" )]
