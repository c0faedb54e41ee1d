// The two helpers of IPDPPRServicesImpl that IPDGenericServices.getPackagesDefinition
// and expandObjectJob call.
namespace com.quavanex.selveto.ipdwsimpl {
    public partial class IPDPPRServicesImpl {
        /// <summary>
        /// The packages are the projects: the objects in the child lists of the project root, each as a
        /// PackageDefinition whose identifier holds the project id (as getClassesShortDefinition reads it)
        /// and whose name and alias are the project name.
        /// </summary>
        public static com.quavanex.pprgenericws.Status getPackagesDefinitionInternal(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.pprgenericws.PackageDefinitionArrayHolder oPackages) {
            java.util.Vector packages = new java.util.Vector();
            try {
                com.quavanex.selveto.ipdif.IPDBaseDataObject projectRoot = ipdConnector.getProjectRoot();
                java.util.Enumeration lists = com.quavanex.selveto.ipdutilities.IPDPPRServicesUtil.getConfigManager().getChildListNamesOfObject(ipdConnector, projectRoot, "", (short)2).elements();
                while (lists.hasMoreElements()) {
                    java.util.Enumeration projects = com.quavanex.selveto.ipdutilities.IPDPPRServicesIPD.getChildren(projectRoot, (string)lists.nextElement()).elements();
                    while (projects.hasMoreElements()) {
                        com.quavanex.selveto.ipdif.IPDBaseDataObject project = (com.quavanex.selveto.ipdif.IPDBaseDataObject)projects.nextElement();
                        string name = com.quavanex.selveto.ipdutilities.Utilities.getAttributeString(project.getAttribute("name"));
                        com.quavanex.pprgenericws.PackageIdentifier id = new com.quavanex.pprgenericws.PackageIdentifier(name, com.ms.vjsharp.lang.StringImpl.getBytes(project.getId()));
                        packages.addElement(new com.quavanex.pprgenericws.PackageDefinition(id, name, "", new com.quavanex.pprgenericws.PackageIdentifier[0], new com.quavanex.pprgenericws.PackageIdentifier[0]));
                    }
                }
            } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException ex) {
                com.quavanex.selveto.ipdutilities.IPDPPRServicesUtil.logException((java.lang.Exception)ex);
                return com.quavanex.selveto.ipdutilities.Constants.STATUS_FAIL;
            }
            com.quavanex.pprgenericws.PackageDefinition[] result = new com.quavanex.pprgenericws.PackageDefinition[packages.size()];
            packages.copyInto(result);
            oPackages.setValue(result);
            return com.quavanex.selveto.ipdutilities.Constants.STATUS_OK;
        }

        /// <summary>
        /// Keeps the objects of the project the select expression names (a condition "ergoproject = '&lt;id&gt;'");
        /// without such a condition every object is kept.
        /// </summary>
        public static java.util.Enumeration filterForProject(java.util.Enumeration iObjects, com.quavanex.selveto.ipdutilities.IPDSelectParser selparser) {
            string condition = selparser == null ? null : (string)selparser.extractSimpleProperties().get("ergoproject");
            if (condition == null) return iObjects;
            string projectId = condition.TrimStart('=').Trim().Trim('\'');
            java.util.Vector kept = new java.util.Vector();
            while (iObjects.hasMoreElements()) {
                com.quavanex.selveto.ipdif.IPDBaseDataObject bdo = (com.quavanex.selveto.ipdif.IPDBaseDataObject)iObjects.nextElement();
                object project = bdo.getAttribute("ergoproject");
                string id = project is com.quavanex.selveto.ipdif.IPDBaseDataObject ? ((com.quavanex.selveto.ipdif.IPDBaseDataObject)project).getId() : (project == null ? null : project.ToString());
                if (projectId.Equals(id)) kept.addElement(bdo);
            }
            return kept.elements();
        }
    }
}
