/*
 * Registers the grid extension with the coded UI test framework. It describes the package and,
 * through GetService, hands out the technology managers, property providers and action filters
 * that the framework asks for by type. Each array is built on the first request and the same
 * instance is returned on later requests, while any other service type gets null.
 */
using System;
using Microsoft.VisualStudio.TestTools.UITest.Extension;
using Microsoft.VisualStudio.TestTools.UITesting;
using Microsoft.VisualStudio.TestTools.UITest.Common;

namespace Janus.Windows.GridEX.UITestExtension
{
    internal class GridEXExtensionPackage : UITestExtensionPackage
    {
        static string packageDescription = "Janus GridEX UITest Extension Package";
        static string packageName = "GridEX UITestExtension";

        public override string PackageDescription
        {
            get { return packageDescription; }
        }

        public override string PackageName
        {
            get { return packageName; }
        }

        public override string PackageVendor
        {
            get { return "Janus Systems"; }
        }

        public override System.Version PackageVersion
        {
            get { return new System.Version(1, 0); }
        }

        public override System.Version VSVersion
        {
            get
            {
                return new System.Version(11, 0);
            }
        }

        UITechnologyManager[] _technologyManagers;
        UITestPropertyProvider[] _propertyProviders;
        UITestActionFilter[] _actionFilters;

        public override object GetService(Type serviceType)
        {
            if (serviceType == typeof(UITechnologyManager))
            {
             
                // Because creation is lazy, repeated GetService calls share one set of manager
                // instances, so any state they hold lives as long as this package object.
                if (_technologyManagers == null)
                    _technologyManagers = new UITechnologyManager[]
                    {
                          new GridEXTechnologyManager(),
                          new JanusEditTechnologyManager()
                          
                    };
                return _technologyManagers;
            }
            else if (serviceType == typeof(UITestPropertyProvider))
            {
                if (_propertyProviders == null)
                    _propertyProviders = new UITestPropertyProvider[]
                    {
                            new JanusPropertyProvider(),
                            new JanusEditPropertyProvider()};
                return _propertyProviders;
            }
            else if (serviceType == typeof(UITestActionFilter))
            {
                // The filters are handed over in this array order.
                if (_actionFilters == null)
                    _actionFilters = new UITestActionFilter[] {
                        new JanusActionFilter(),
                        new CellEditorFilter(),
                        new CellButtonDragActionFilter(),
                        new EditBoxFilters()                        
                        
                    };
                return _actionFilters;
            }

            // Null tells the caller that this package offers no service of the requested type.
            return null;
        }


        /// <summary>
        /// Disposal does nothing, and the cached arrays stay in place.
        /// </summary>
        public override void Dispose()
        {
           
        }
    }
}
