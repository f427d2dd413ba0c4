/*
 * Abstract root for EDML elements, giving property-change notification, a GUID identity set at
 * construction, and virtual hooks for XML loading and generation, validation, and shallow and deep
 * cloning and copying. In this base the hooks do no work: loading and both copy methods are empty,
 * generation, Clone and DeepClone return null, validation reports true, and the element type is
 * NotSpecified. Derived types can override each hook, and can replace the GUID only through the
 * protected setter.
 */
using System;
using System.ComponentModel;
using System.Xml;

using WeltaRia;

namespace ZALDETIA.TELDATORCore
{
    ///<summary>
    /// 基于EDML的抽象对象基类
    ///<summary>
    [Serializable]
    public abstract class AEDMLElement : INotifyPropertyChanged, ICloneable, ICopyable, IDeepClonable, IDeepCopyable, IEDMLElement
    {

        #region 公有构造方法...

        /// <summary>
        /// 执行该构造方法，创建一个新的EDML元素
        /// </summary>
        public AEDMLElement()
        {
        }

        #endregion

        #region 事件与成员...

        /// <summary>
        /// Holds the handlers attached through PropertyChanged; it stays null while none are
        /// attached.
        /// </summary>
        private PropertyChangedEventHandler oPropertyChanged;
        /// <summary>
        /// 触发属性变化事件
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged
        {
            add
            {
                oPropertyChanged += value;
            }
            remove
            {
                oPropertyChanged -= value;
            }
        }
        /// <summary>
        /// 当属性变化时,触发该函数
        /// </summary>
        /// <param name="PropertyName">产生变化的属性名</param>
        protected virtual void OnPropertyChanged(string PropertyName)
        {
            // Skipping the call when the delegate is null avoids a NullReferenceException when no
            // one is listening.
            if (oPropertyChanged != null)
            {
                oPropertyChanged(this, new PropertyChangedEventArgs(PropertyName));
            }
        }

        /// <summary>
        /// The field initializer gives each instance a fresh GUID before any constructor body runs.
        /// </summary>
        Guid oUniqueID = Guid.NewGuid();
        /// <summary>
        /// EDML元素的唯一性标识ID
        /// </summary>
        public virtual Guid UniqueID
        {
            get
            {
                return oUniqueID;
            }
            protected set
            {
                // Assigning an equal GUID does nothing, and no change notification is raised
                // either way.
                if (oUniqueID != value)
                {
                    oUniqueID = value;
                }
            }
        }

        /// <summary>
        /// 获取EDML元素的类别信息
        /// </summary>
        public virtual TELDATORElementTypes TELDATORElementType
        {
            get
            {
                // Virtual, so a derived type can report a specific category instead of
                // NotSpecified.
                return TELDATORElementTypes.NotSpecified;
            }
        }

        /// <summary>
        /// 从EDML格式读取信息
        /// </summary>
        /// <param name="SourceNode">输入的XML元素</param>
        public virtual void LoadFromTELDATOR(XmlElement SourceNode)
        {            

        }

        /// <summary>
        /// 生成EDML格式信息
        /// </summary>
        /// <param name="ParentDocument">父XML文档节点</param>
        /// <param name="ParentNode">父XML节点</param>
        /// <returns>生成的EDML格式信息</returns>
        public virtual System.Xml.XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            // The base version returns null without touching ParentDocument or ParentNode, so
            // nothing is appended.
            XmlElement ReturnElement = null;

            return ReturnElement;
        }


        /// <summary>
        /// 检查该元素是否满足规则
        /// </summary>
        /// <param name="ValidationErrorMessage">返回错误信息</param>
        /// <returns>是否满足</returns>
        public virtual bool IsElementValid(ref string ValidationErrorMessage)
        {
            // ValidationErrorMessage is left exactly as the caller passed it.
            bool IsValid = true;

            return IsValid;
        }

        /// <summary>
        /// 复制该对象
        /// </summary>
        /// <returns>新的复制的对象</returns>
        public virtual object Clone()
        {
            object NewObject = null;

            return NewObject;
        }

        /// <summary>
        /// 复制对象的属性
        /// </summary>
        /// <param name="SourceObject">源对象</param>
        public virtual void Copy(object SourceObject)
        {

        }

        #endregion

        #region "DeepClonable" & "DeepCopyable"...

        /// <summary>
        /// 克隆对象
        /// </summary>
        /// <returns>克隆后的对象</returns>
        public virtual object DeepClone()
        {
            return null;
        }

        /// <summary>
        /// 复制对象
        /// </summary>
        /// <param name="SourceObject">对象</param>
        public virtual void DeepCopy(object SourceObject)
        {

        }

        #endregion
    }
}
