/*
 * Wraps a single Part for display and editing. Pass-through properties expose its fields, while
 * the price, lead-time, date and image-path properties format or derive values from it. Quantity
 * and CutLength are kept as the text the user typed and are validated in their setters, with
 * failures stored per property and reported through INotifyDataErrorInfo. AddPartCommand clones
 * the view model and hands the copy to PartSelectorMainContext.AddPart, and UpdatedPart later
 * parses the text back into the wrapped Part, which every clone shares.
 */
using ZALDETIA.CommonLibrary.WPF;
using ZALDETIA.PartsConfigurator;
using PartSelectorUI.resources;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Windows.Input;

namespace PartSelectorUI
{
    public class PartViewModel :
        INotifyPropertyChanged,
        INotifyDataErrorInfo
    {
        #region Private Fields And Events

        /// <summary>
        /// Clone passes this same Part instance to the copy, so UpdatedPart on any clone writes
        /// into one shared object.
        /// </summary>
        private Part _part;
        /// <summary>
        /// This is the application-wide switch; the Quantity setter allows decimals only when this
        /// switch and the part's own flags agree.
        /// </summary>
        private bool _enableFractionalQuantity;

        private string _partsImagePath = string.Empty;
        private string _removePartText = string.Empty;
        private string _addPartText = string.Empty;
        private ICommand _addPartCommand;
        private bool _inEditLineWorkflow;
        private string _cutLength = string.Empty;
        private string _quantity = string.Empty;
        /// <summary>
        /// Both image paths are cached on the first read that can build them, and later reads
        /// return the cached value.
        /// </summary>
        private string _imageFullPath;
        private string _detailImageFullPath;
        public event PropertyChangedEventHandler PropertyChanged;
        #endregion

        #region Constructors

        /// <summary>
        /// Loads the localized button captions; the other constructor chains here first.
        /// </summary>
        public PartViewModel()
        {
            _addPartText = Strings.AddPartText;
            _removePartText = Strings.RemovePartText;
        }

        public PartViewModel(Part part, string partsImagePath, bool enableFractionalQuantity)
            : this()
        {
            // The part and flags must be stored before Quantity and CutLength are assigned,
            // because both setters read AllowsCutLength and AllowsFractionalQuantity from _part to
            // validate.
            _part = part;
            _partsImagePath = partsImagePath;
            _enableFractionalQuantity = enableFractionalQuantity;
            // A null LineItemMasterQuantity becomes "1". Going through the setter validates the
            // starting value, so a stored 2.5 on a part limited to whole numbers starts out with a
            // Quantity error.
            Quantity = part.LineItemMasterQuantity.GetValueOrDefault(1).ToString();
            // A zero or negative stored length leaves CutLength empty, which for a cut-length part
            // keeps CanAddPart false until the user types one.
            if (part.CutLength > 0)
            {
                CutLength = part.CutLength.ToString();
            }
        }
        #endregion

        #region Public Properties And Events

        public ICommand AddPartCommand
        {
            get
            {
                if (_addPartCommand == null)
                {
                    // The command is created on first read. Its parameter is the
                    // PartSelectorMainContext to add to, and CanAddPart decides whether it can
                    // run.
                    _addPartCommand = new RelayCommand<PartSelectorMainContext>(
                        (p) => this.AddPart(p),
                        (p) => this.CanAddPart);
                }
                return _addPartCommand;
            }
        }
        public bool CanAddPart
        {
            get
            {
                // An empty CutLength records no error, so the second test is what blocks adding a
                // cut-length part with no length: with HasErrors false and CutLength blank, this
                // still returns false.
                return !HasErrors
                    && !(AllowsCutLength && string.IsNullOrWhiteSpace(CutLength));
            }
        }
        public void AddPart(PartSelectorMainContext mainContext)
        {
            if (mainContext != null)
            {
                // A copy is added so that the entry in the added list gets its own text fields and
                // error state while this row stays editable.
                PartViewModel newPart = this.Clone();
                mainContext.AddPart(newPart);
            }
        }
        public PartViewModel Clone()
        {
            // The constructor first seeds the values from the Part, and then the initializer
            // replaces them with this view model's current text. The setters rerun validation, so
            // the copy carries matching errors.
            return new PartViewModel(_part, _partsImagePath, _enableFractionalQuantity)
            {
                CutLength = this.CutLength,
                Quantity = this.Quantity
            };
        }
        /// <summary>
        /// Each read writes into _part, so this getter changes the shared Part as a side effect.
        /// </summary>
        public Part UpdatedPart
        {
            get
            {
                // use userinput to change part quanity and cutLength
                float quantity = 1f;
                // Text that fails to parse leaves the Part's current value untouched. For example,
                // Quantity "abc" keeps LineItemMasterQuantity as it was, and a blank CutLength
                // keeps the stored CutLength. The 1f initial values are never used, since TryParse
                // overwrites them.
                if (float.TryParse(Quantity, out quantity))
                {
                    _part.LineItemMasterQuantity = quantity;
                }
                float cutLength = 1f;
                if (float.TryParse(CutLength, out cutLength))
                {
                    _part.CutLength = cutLength;
                }
                return _part;
            }
        }

        public bool InEditLineWorkflow
        {
            get
            {
                return _inEditLineWorkflow;
            }
            set
            {
                _inEditLineWorkflow = value;
                // NotInEditLineWorkflow and CutLengthIsNotEditable are computed from this flag, so
                // their notifications are raised here too.
                OnPropertyChanged("InEditLineWorkflow");
                OnPropertyChanged("NotInEditLineWorkflow");
                OnPropertyChanged("CutLengthIsNotEditable");
            }
        }
        public bool CutLengthIsNotEditable
        {
            get
            {
                // True outside the edit-line workflow, or for parts that take no cut length.
                return (!_inEditLineWorkflow || !AllowsCutLength);
            }
        }
        public bool NotInEditLineWorkflow
        {
            get
            {
                return !_inEditLineWorkflow;
            }
        }
        public string RemovePartText
        {
            get
            {
                return _removePartText;
            }
        }
        public string AddPartText
        {
            get
            {
                return _addPartText;
            }
        }
        public string ImageFullPath
        {
            get
            {
                // The path is built only when a PNG name exists. A brand adds a relative step to a
                // sibling folder: with _partsImagePath P, brand B and file f.png, the result is
                // P\..\BImages\f.png, left unnormalized because Path.Combine only joins.
                if (String.IsNullOrWhiteSpace(_imageFullPath) && !String.IsNullOrWhiteSpace(DrawingImagePNG))
                {
                    string brandDir = string.Empty;
                    if (!String.IsNullOrWhiteSpace(_part.PKBrandName))
                    {
                        brandDir = "..\\" + _part.PKBrandName + "Images\\";
                    }
                    _imageFullPath = Path.Combine(_partsImagePath, brandDir);
                    if (!String.IsNullOrWhiteSpace(DrawingImagePNG))
                    {
                        _imageFullPath = Path.Combine(_imageFullPath, DrawingImagePNG);
                    }
                }
                return _imageFullPath;
            }
        }
        public string DetailImageFullPath
        {
            get
            {
                // Uses the same folder rule as ImageFullPath, but is built when either file name
                // exists and prefers the SVG over the PNG.
                if (String.IsNullOrWhiteSpace(_detailImageFullPath)
                    && (!String.IsNullOrWhiteSpace(DrawingImagePNG) || !String.IsNullOrWhiteSpace(DrawingImageSVG)))
                {
                    string brandDir = string.Empty;
                    if (!String.IsNullOrWhiteSpace(_part.PKBrandName))
                    {
                        brandDir = "..\\" + _part.PKBrandName + "Images\\";
                    }
                    _detailImageFullPath = Path.Combine(_partsImagePath, brandDir);
                    if (!String.IsNullOrWhiteSpace(DrawingImageSVG))
                    {
                        _detailImageFullPath = Path.Combine(_detailImageFullPath, DrawingImageSVG);
                    }
                    else if (!String.IsNullOrWhiteSpace(DrawingImagePNG))
                    {
                        _detailImageFullPath = Path.Combine(_detailImageFullPath, DrawingImagePNG);
                    }
                }
                return _detailImageFullPath;
            }
        }
        public int PartID
        {
            get { return _part.PartID; }
        }
        public string PartNumber
        {
            get { return _part.PartNumber; }
        }
        public string Description
        {
            get { return _part.Description; }
        }
        public string Brand
        {
            get { return _part.Brand; }
        }
        public string Catalog
        {
            get { return _part.Catalog; }
        }
        public string Product
        {
            get { return _part.Product; }
        }
        public string StyleShape
        {
            get { return _part.StyleShape; }
        }
        public string ReplacementCode
        {
            get { return _part.ReplacementItemMasterCode; }
        }
        public string UnitOfMeasure
        {
            get { return _part.UnitOfMeasure; }
        }
        public string LeadTime
        {
            get
            {
                // A negative lead time is shown as blank; otherwise the number is placed into the
                // localized LeadTimeDays format.
                if (_part.LeadTime < 0)
                {
                    return string.Empty;
                }
                else
                {
                    return string.Format(Strings.LeadTimeDays, _part.LeadTime);
                }
            }
        }
        public string AvailableDate
        {
            get
            {
                return DateFieldToString(_part.AvailableDate); ;
            }
        }
        public string ManufacturingDate
        {
            get
            {
                return DateFieldToString(_part.EndManufactureDate);
            }
        }
        public string ObsoleteDate
        {
            get
            {
                return DateFieldToString(_part.ObsoleteDate);
            }
        }
        private string DateFieldToString(DateTime date)
        {
            // DateTime.MinValue and MaxValue are treated as no date and shown blank; other dates
            // use the current culture's short date format.
            if (date == DateTime.MinValue || date == DateTime.MaxValue)
            {
                return string.Empty;
            }
            return date.ToShortDateString();
        }
        public bool AllowsCutLength
        {
            get { return _part.AllowsCutLength; }
        }
        public bool AllowsFractionalQuantity
        {
            get { return _part.AllowsFractionalQuantity; }
        }
        public string CutLengthUnitOfMeasure
        {
            get { return _part.CutLengthUnitOfMeasure; }
        }
        public string DrawingImagePNG
        {
            get { return _part.ImageFileNamePNG ; }
        }
        public string DrawingImageSVG
        {
            get { return _part.ImageFileNameSVG; }
        }

        public string PriceDisplay
        {
            get
            {
                // Configurable parts, then cut-length-priced parts, show fixed localized text,
                // checked in that order. Other parts show per-unit price plus adder, formatted as
                // currency for the current culture.
                if (Configurable)
                {
                    return Strings.PriceDisplayForConfigurablePart;
                }
                else if (_part.StandardListPriceDependsOnCutLength)
                {
                    return Strings.PriceDisplayForCutLengthPart;
                }
                else
                {
                    return (_part.ListPricePerUnit + _part.ListPriceAdder).ToString("C");
                }
            }
        }
        public string PriceDisplayWithCutLengthCalculation
        {
            get
            {
                if (Configurable)
                {
                    return Strings.PriceDisplayForConfigurablePart;
                }
                else if (_part.StandardListPriceDependsOnCutLength)
                {
                    // Cut-length pricing is adder plus length times per-unit price: an adder of 5,
                    // a per-unit price of 2 and CutLength "3" give 11, formatted as currency. A
                    // blank or flagged CutLength gives an empty string instead of a price.
                    if (String.IsNullOrEmpty(CutLength) || PropertyHasErrors("CutLength"))
                    {
                        return string.Empty;
                    }
                    else
                    {
                        return (_part.ListPriceAdder + Convert.ToSingle(CutLength) * _part.ListPricePerUnit).ToString("C");
                    }
                }
                else
                {
                    return (_part.ListPricePerUnit + _part.ListPriceAdder).ToString("C");
                }
            }
        }
        public string PriceDisplayFormula
        {
            get
            {
                // Only cut-length-priced parts get a formula. One of four localized templates is
                // picked by whether a cut-length unit exists and whether the adder is zero.
                if (!_part.StandardListPriceDependsOnCutLength)
                {
                    return string.Empty;
                }

                string formula = string.Empty;
                if (string.IsNullOrWhiteSpace(CutLengthUnitOfMeasure))
                {
                    if (_part.ListPriceAdder == 0)
                    {
                        formula = Strings.PriceFormulaCutLengthWithoutUnit;
                    }
                    else
                    {
                        formula = Strings.PriceFormulaAdderPlusCutLengthWithoutUnit;
                    }
                }
                else
                {
                    if (_part.ListPriceAdder == 0)
                    {
                        formula = Strings.PriceFormulaCutLengthWithUnit;
                    }
                    else
                    {
                        formula = Strings.PriceFormulaAdderPlusCutLengthWithUnit;
                    }
                }
                // Per-unit price, adder and unit are passed as format arguments 0, 1 and 2 to
                // whichever template was chosen, and the result is then placed inside
                // WrappedPriceFormula.
                formula = string.Format(formula, _part.ListPricePerUnit.ToString(), _part.ListPriceAdder.ToString(), CutLengthUnitOfMeasure);
                formula = string.Format(Strings.WrappedPriceFormula, formula);
                return formula;
            }
        }

        public string CutLength
        {
            get
            {
                return _cutLength;
            }
            set
            {
                // Assigning the current text does nothing and raises no notifications. Only
                // cut-length parts are validated; for other parts any text is stored as is.
                if (CutLength != value)
                {
                    if (AllowsCutLength)
                    {
                        float valueNum = 0;
                        //cutlength can be empty, and that would cause no validation errors to be shown
                        if (!string.IsNullOrWhiteSpace(value))
                        {
                            // Text that does not parse, or is zero or negative, such as "abc", "0"
                            // or "-2", sets the error. The text is still stored, so the user sees
                            // what they typed.
                            if (!float.TryParse(value, out valueNum) || valueNum <= 0)
                            {
                                AddError("CutLength", Strings.ValidationCutLength);
                            }
                            else
                            {
                                RemoveError("CutLength");
                            }
                        }
                        else
                        {
                            RemoveError("CutLength");
                        }
                    }
                    _cutLength = value;
                    OnPropertyChanged("CutLength");
                    // The calculated price depends on CutLength, so its binding is refreshed with
                    // each change.
                    OnPropertyChanged("PriceDisplayWithCutLengthCalculation");
                }
            }
        }
        public string Quantity
        {
            get
            {
                return _quantity;
            }
            set
            {
                if (Quantity != value)
                {
                    // Decimals are accepted only when fractional quantities are enabled for the
                    // application, the part takes no cut length, and the part itself allows
                    // fractions.
                    if (_enableFractionalQuantity && !AllowsCutLength && AllowsFractionalQuantity)
                    {
                        float valueNum;
                        if (!float.TryParse(value, out valueNum) || valueNum <= 0)
                        {
                            AddError("Quantity", Strings.ValidationQuantity);
                        }
                        else
                        {
                            string[] decimalHelper = value.Split('.');
                            // At most three digits are allowed after a '.': "1.25" passes, while
                            // "1.2345" splits into "1" and "2345" and is rejected.
                            if (decimalHelper.Length > 1 && decimalHelper[1].Length > 3)
                            {
                                AddError("Quantity", Strings.ValidationQuantity);
                            }
                            else
                            {
                                RemoveError("Quantity");
                            }
                        }
                    }
                    else
                    {
                        int valueNum;
                        // On this path only positive whole numbers pass, so "2.5" and "0" both
                        // fail.
                        if (!int.TryParse(value, out valueNum) || valueNum <= 0)
                        {
                            AddError("Quantity", Strings.ValidationQuantity);
                        }
                        else
                        {
                            RemoveError("Quantity");
                        }
                    }
                    // Invalid text is stored too, with its error left in place for the binding to
                    // show.
                    _quantity = value;
                    OnPropertyChanged("Quantity");
                }
            }
        }
        public bool Configurable
        {
            get { return _part.Configurable; }
        }

        #endregion

        #region INotifyDataErrorInfo

        /// <summary>
        /// Holds at most one message per property, since AddError replaces any earlier list. A
        /// property is valid exactly when it has no key here.
        /// </summary>
        private Dictionary<string, List<string>> _errors = new Dictionary<string, List<string>>();

        public bool HasErrors
        {
            // True while any property has an error, which is what CanAddPart checks.
            get { return (_errors.Count > 0); }
        }
        public bool IsValid
        {
            get { return !HasErrors; }
        }
        public void AddError(string propertyName, string error)
        {
            _errors[propertyName] = new List<string>() { error };
            NotifyErrorsChanged(propertyName);
        }
        public void RemoveError(string propertyName)
        {
            if (_errors.ContainsKey(propertyName))
            {
                _errors.Remove(propertyName);
            }
            // ErrorsChanged is raised even when the property had no error to remove.
            NotifyErrorsChanged(propertyName);
        }
        public void NotifyErrorsChanged(string propertyName)
        {
            if (ErrorsChanged != null)
            {
                ErrorsChanged(this, new DataErrorsChangedEventArgs(propertyName));
            }
        }

        protected virtual void OnPropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        public IEnumerable GetErrors(string propertyName)
        {
            // A null or empty name, which asks for object-level errors, and a property without
            // errors both return null rather than an empty list.
            if (String.IsNullOrEmpty(propertyName) || !_errors.ContainsKey(propertyName))
            {
                return null;
            }
            else
            {
                return _errors[propertyName];
            }
        }
        private bool PropertyHasErrors(string propertyName)
        {
            return propertyName != null && _errors.ContainsKey(propertyName);
        }
        #endregion

        #region INotifyDataErrorInfo Members

        public event EventHandler<DataErrorsChangedEventArgs> ErrorsChanged;

        #endregion
    }
}
