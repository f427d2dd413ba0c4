/*
 * Enumerations of part tree mapping kinds and node kinds; the import keys node-string trees by
 * Brand through StyleShape.
 */
using System.Data.SqlTypes;
using System.Data.SqlClient;
using SharedExternal;

namespace WeltaRiaEditor.Parts {
	public enum PartTreeMappingType {
		Direct = 0,
		Security = 1
	}

	public enum PartTreeType {
		Spacer = 0,
		FreeFormRoot = 1,
		FreeForm = 2,
		Brand = 3,
		Catalog = 4,
		Product = 5,
		StyleShape = 6
	}
}
