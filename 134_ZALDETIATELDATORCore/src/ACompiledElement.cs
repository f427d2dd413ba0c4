/*
 * Abstract base that gives derived types property-change notification. Handlers attach through the
 * explicit PropertyChanged accessors into a private delegate field, and derived types call
 * OnPropertyChanged with a property name to notify them.
 */
using System;
using System.ComponentModel;

namespace ZALDETIA.TELDATORCore
{
    ///<summary>
    /// 抽象编译对象的基类
    ///<summary>
    [Serializable]
    public abstract class ACompiledElement:INotifyPropertyChanged
    {
        #region 公有构造方法...        

        /// <summary>
        /// 初始化编译对象
        /// </summary>
        public ACompiledElement()
        {
        }

        #endregion

        #region 事件与成员...

        /// <summary>
        /// Backing delegate for the event; it is null until a handler is added.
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
            if (oPropertyChanged != null)
            {
                // The sender is this instance; with no handlers attached, the null check above
                // turns the call into a no-op.
                oPropertyChanged(this, new PropertyChangedEventArgs(PropertyName));
            }
        }

        #endregion
    }
}
