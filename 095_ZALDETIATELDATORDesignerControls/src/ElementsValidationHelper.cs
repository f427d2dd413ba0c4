using ZALDETIA.TELDATORCore.Elements.ConnectionPoint;
using ZALDETIA.TELDATORCore.Elements.Model;
using ZALDETIA.TELDATORCore.Elements.Scene;

namespace ZALDETIA.TELDATORDesigner.Controls
{
    /// <summary>
    /// Keeps the rest of a scene in step when an element's ID is changed (written from its callers,
    /// ModelControl and ComplexModelControl).
    /// </summary>
    public static class ElementsValidationHelper
    {
        /// <summary>
        /// The complex models of the scene keep copies of the connection points they join; those of
        /// SourceModel that carry OldID take NewID.
        /// </summary>
        public static void UpdateConnectionPointID(AScene Scene, AModel SourceModel, string OldID, string NewID)
        {
            if (Scene == null || OldID == NewID)
                return;

            foreach (ComplexModel oComplexModel in Scene.ComplexModels)
            {
                foreach (ModelToModelDetail oDetail in oComplexModel.ModelConnections)
                {
                    if (IsModel(oDetail.ModelA, SourceModel) && IsPoint(oDetail.ModelAConnectionPoint, OldID))
                        oDetail.ModelAConnectionPoint.ID = NewID;
                    if (IsModel(oDetail.ModelB, SourceModel) && IsPoint(oDetail.ModelBConnectionPoint, OldID))
                        oDetail.ModelBConnectionPoint.ID = NewID;
                }
            }
        }

        /// <summary>
        /// The complex models of the scene that are SourceModel (the same instance or one of the same
        /// ID) have their child model detail called OldID, and the connection ends that name it, take
        /// NewID.
        /// </summary>
        public static void UpdateChildID(AScene Scene, ComplexModel SourceModel, string OldID, string NewID)
        {
            if (Scene == null || OldID == NewID)
                return;

            foreach (ComplexModel oComplexModel in Scene.ComplexModels)
            {
                if (oComplexModel != SourceModel && oComplexModel.ID != SourceModel.ID)
                    continue;

                foreach (ComplexModelChildModelDetail oDetail in oComplexModel.Models)
                {
                    if (oDetail.ChildID == OldID)
                        oDetail.ChildID = NewID;
                }
                foreach (ModelToModelDetail oDetail in oComplexModel.ModelConnections)
                {
                    if (oDetail.ModelA != null && oDetail.ModelA.ChildID == OldID)
                        oDetail.ModelA.ChildID = NewID;
                    if (oDetail.ModelB != null && oDetail.ModelB.ChildID == OldID)
                        oDetail.ModelB.ChildID = NewID;
                }
            }
        }

        private static bool IsModel(ComplexModelChildModelDetail Detail, AModel SourceModel)
        {
            return Detail != null && (Detail.Model == SourceModel || Detail.ModelID == SourceModel.ID);
        }

        private static bool IsPoint(AConnectionPoint Point, string ID)
        {
            return Point != null && Point.ID == ID;
        }
    }
}
