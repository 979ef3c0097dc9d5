/*
 * Bundles a container, the edited object, its property descriptor and a service provider into an
 * ITypeDescriptorContext, so a UI type editor can run without a designer host. Service requests go
 * straight to the supplied provider, and the change notifications are forwarded to the
 * IComponentChangeService that the provider returns.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Implementation of ITypeDescriptorContext allowing the handling of EditorUITypes other than through Visual Studio.
    /// </summary>
    internal class BarContext : ITypeDescriptorContext
    {
        private IContainer pContainer;
        private object pInstance;
        private PropertyDescriptor pPropertyDescriptor;
        /// <summary>
        /// Every service comes from this provider, including the IComponentChangeService used by
        /// the change notifications.
        /// </summary>
        private IServiceProvider pServiceProvider;

        #region Properties

        public IContainer Container
        {
            get { return pContainer; }
        }

        public object Instance
        {
            get { return pInstance; }
        }

        public PropertyDescriptor PropertyDescriptor
        {
            get { return pPropertyDescriptor; }
        }

        #endregion

        public BarContext(IContainer container, object instance, PropertyDescriptor propertyDescriptor,
                          IServiceProvider serviceProvider)
        {
            pContainer = container;
            pInstance = instance;
            pPropertyDescriptor = propertyDescriptor;
            pServiceProvider = serviceProvider;
        }

        public object GetService(Type type)
        {
            return pServiceProvider.GetService(type);
        }

        public void OnComponentChanged()
        {
            IComponentChangeService componentChangeService =
                (IComponentChangeService) GetService(typeof (IComponentChangeService));

            // Old and new values are passed as null, so listeners learn only which property of
            // pInstance changed.
            componentChangeService.OnComponentChanged(pInstance, pPropertyDescriptor, null, null);
        }

        public bool OnComponentChanging()
        {
            IComponentChangeService componentChangeService =
                (IComponentChangeService) GetService(typeof (IComponentChangeService));

            // Always reports that the change may go ahead; the change service does not affect the
            // return value.
            componentChangeService.OnComponentChanging(pInstance, pPropertyDescriptor);

            return true;
        }
    }
}
