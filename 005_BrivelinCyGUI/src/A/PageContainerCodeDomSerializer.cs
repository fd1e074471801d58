/*
 * Builds designer code for a container that holds page nodes. Serialize first lets the serializer
 * registered for CyDialogTree's base type produce the statements. It then appends one call per
 * node in the collection property named by KQ.L(48419), passing that node's dialog page field and
 * its Index. Deserialize hands everything to the same base serializer, so the appended calls are
 * read back as ordinary statements.
 */
#region Using directives


using System;
using System.CodeDom;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Reflection;
using Brivelin.CyGUI.Base;

#endregion

namespace A
{
    class PageContainerCodeDomSerializer : CodeDomSerializer
    {
        #region PageContainerCodeDomSerializer 构造和析构

        public PageContainerCodeDomSerializer()
        {

        }
        #endregion


        public override object Deserialize(IDesignerSerializationManager manager, object codeObject)
        {
            return GetBaseSerializer(manager).Deserialize(manager, codeObject);
        }

        public override object Serialize(IDesignerSerializationManager manager, object value)
        {
            object codeObject = GetBaseSerializer(manager).Serialize(manager, value);
            // The cast requires the base serializer to return a CodeStatementCollection; any other
            // result throws InvalidCastException.
            CodeStatementCollection statements = (CodeStatementCollection)codeObject;
            // The same property name is used again when the call is built, so the generated call
            // targets this same collection.
            CyPageNodeCollection thisPages = (CyPageNodeCollection)TypeDescriptor.GetProperties(value)[KQ.L(48419)].GetValue(value);
            string FullName = manager.GetName(value);

            foreach (CyPageNode node in thisPages)
            {
                CodeThisReferenceExpression self = new CodeThisReferenceExpression();
                CodeFieldReferenceExpression varPage1 = new CodeFieldReferenceExpression(self, FullName);
                // Each node's DialogPage needs a name known to the manager, because the call
                // argument refers to a field of that name.
                CodeFieldReferenceExpression dlgPage = new CodeFieldReferenceExpression(self, manager.GetName(node.DialogPage));
                CodeMethodInvokeExpression invoke = new CodeMethodInvokeExpression(
                    new CodePropertyReferenceExpression(varPage1, KQ.L(48419)),
                    KQ.L(50039), dlgPage, new CodePrimitiveExpression(node.Index));

                statements.Add(invoke);
            }
            return codeObject;
        }

        
        private CodeDomSerializer GetBaseSerializer(IDesignerSerializationManager manager)
        {
            // Serialize and Deserialize both go through this lookup, so they always use the same
            // serializer.
            return (CodeDomSerializer)manager.GetSerializer(typeof(CyDialogTree).BaseType, typeof(CodeDomSerializer));
        }
    }
}
