using System.Runtime.CompilerServices;

[assembly: InternalsVisibleTo("013_MelvirexDevCom.Tests")]
