/*
 * Maps each listed NodeTypes value to the name string used for that node. Most names match the
 * enum member, but PK, Databases and SqlToAccessDatabases map to different names.
 */
namespace ZALDETIA.AutoloaderLib.Shared
{
    public static class EnumExtensions
    {
        public static string GetNodeName(this NodeTypes nodeType)
        {
            string name = string.Empty;

            // For example, NodeTypes.Databases returns DBIntegration. Any value with no case,
            // including an integer cast to the enum, leaves name at its empty initial value.
            switch (nodeType)
            {
                case NodeTypes.PK:
                    name = "ProductKnowledge";
                    break;
                case NodeTypes.Configurator:
                    name = "Configurator";
                    break;
                case NodeTypes.CenterpointDB:
                    name = "CenterpointDB";
                    break;
                case NodeTypes.ReportingDB:
                    name = "ReportingDB";
                    break;
                case NodeTypes.ConvertCenterpointDB:
                    name = "ConvertCenterpointDB";
                    break;
                case NodeTypes.ChangeCenterpointDBPassword:
                    name = "ChangeCenterpointDBPassword";
                    break;
                case NodeTypes.Databases:
                    name = "DBIntegration";
                    break;
                case NodeTypes.SqlToAccessDatabases:
                    name = "SqlToAccess";
                    break;
                case NodeTypes.BrandedDatabases:
                    name = "BrandedDatabases";
                    break;
                case NodeTypes.AutoloaderUpdates:
                    name = "AutoloaderUpdates";
                    break;
            }

            return name;
        }
    }
}
