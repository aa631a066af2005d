// Build-time tool for running 015_LorviVan under Mono: Debian's Mono System.Data.Entity.dll lacks
// its embedded EDM schema resources (System.Data.Resources.*.xsd), so loading any csdl/ssdl/msl
// fails. This copies those resources from Entity Framework 6 (NuGet EntityFramework 6.4.4, which
// carries the same files under the same names) into a copy of Mono's DLL.
// Usage: EfSchemaPatch <Mono System.Data.Entity.dll> <output System.Data.Entity.dll>
using Mono.Cecil;

var target = AssemblyDefinition.ReadAssembly(args[0]);
var ef6 = AssemblyDefinition.ReadAssembly(typeof(System.Data.Entity.DbContext).Assembly.Location);
var have = new HashSet<string>(target.MainModule.Resources.Select(r => r.Name));
foreach (var r in ef6.MainModule.Resources.OfType<EmbeddedResource>())
    if (r.Name.StartsWith("System.Data.Resources.") && !have.Contains(r.Name))
        target.MainModule.Resources.Add(new EmbeddedResource(r.Name, ManifestResourceAttributes.Public, r.GetResourceData()));
Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(args[1])));
target.Write(args[1]);
