// ICreateMachineIntegrationFile, ICreateMachineIntegrationFile2, implemented by KvalMachineIntegration and used by
// 135's MainSchedulesControl (which creates the integration a machine names, sets it up and has it write the
// machine's files for a batch or a work order).
using System.Collections;
using System.Xml;
using ZALDETIA.View;

namespace ZALDETIA.SchedulerNET
{
    /// <summary>Writes the files a machine of the shop reads its work from.</summary>
    public interface ICreateMachineIntegrationFile
    {
        XmlNode ConfigXML { set; }
        ViewTypes CurrentViewType { get; set; }
        BaseDataAccess DataAccess { get; set; }
        string DefaultFileName1 { get; set; }
        string DefaultFileName2 { get; set; }
        string OutputFilePath1 { get; set; }
        string OutputFilePath2 { get; set; }
        bool UseView { get; set; }

        bool CreateOutputFile(string BatchID);
        bool CreateOutputFile(IView oView);
        bool CreateOutputFile(string LineItemID, string OutputFilePath);
        bool CreateOutputFile(string BatchID, string MachineID, ArrayList oViewData);
    }

    /// <summary>A machine integration that also writes the files for given assembly batches.</summary>
    public interface ICreateMachineIntegrationFile2 : ICreateMachineIntegrationFile
    {
        bool CreateOutputFile(string BatchID, string MachineID, ArrayList BatchOrders, ArrayList oViewData);
    }
}
