/*
 * Three EventArgs classes each carry a single model object: a simple model, a complex model or a
 * model overview. Each takes the model in its constructor and exposes it through a Model property
 * with a protected setter. Only the class itself or a subclass can replace the model after
 * construction.
 */
using System;
using ZALDETIA.TELDATORCore.Elements.Model;

namespace ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls
{
    public class SimpleModelActionEventArgs : EventArgs
    {
        #region Private Variables
        private AModel oModel = null;
        #endregion

        #region Constructors
        public SimpleModelActionEventArgs(AModel NewModel) { Model = NewModel; }
        #endregion

        #region Public Properties
        public AModel Model
        {
            get { return this.oModel; }
            // The inequality check only skips a redundant store. A null argument leaves the field
            // at its initial null, so Model returns null when the constructor got null.
            protected set { if (this.oModel != value) { this.oModel = value; } }
        }
        #endregion
    }
    public class ComplexModelActionEventArgs : EventArgs
    {
        #region Private Variables
        private ComplexModel oModel = null;
        #endregion

        #region Constructors
        public ComplexModelActionEventArgs(ComplexModel NewModel) { Model = NewModel; }
        #endregion

        #region Public Properties
        public ComplexModel Model
        {
            get { return this.oModel; }
            protected set { if (this.oModel != value) { this.oModel = value; } }
        }
        #endregion
    }
    public class ModelOverviewActionEventArgs : EventArgs
    {
        /// <summary>
        /// The model overview (a stored simple or complex model) that the action is for.
        /// </summary>
        public ModelOverviewActionEventArgs(ModelOverview NewModel) { Model = NewModel; }

        public ModelOverview Model { get; protected set; }
    }
}
