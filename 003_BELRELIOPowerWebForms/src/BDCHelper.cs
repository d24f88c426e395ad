/*
 * Reads the settings of SharePoint Business Data columns and fetches external entity data through
 * the farm's Business Data Connectivity service. BDCField parses a field's schema XML into entity
 * name, namespace, system instance and secondary field names. GetBDCData turns every record that
 * an entity's default finder returns into a ListItem of string values, each tagged with an encoded
 * BdcIdentity. SetSecondaryFields works the other way. It decodes the identity stored on a list
 * item, loads that one record through GetEntityInstance, and copies its display value and
 * secondary columns into the item's fields.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.SharePoint;
using Microsoft.SharePoint.BusinessData.MetadataModel;
using Microsoft.SharePoint.BusinessData.SharedService;
using Microsoft.SharePoint.Administration;
using Microsoft.SharePoint.BusinessData.Runtime;
using Microsoft.SharePoint.BusinessData.Infrastructure;
using Microsoft.BusinessData.MetadataModel;
using Microsoft.BusinessData.Runtime;
using System.Data;
using System.Xml.Linq;
using Microsoft.SharePoint.Taxonomy;

namespace BELRELIO.PowerWebForms
{
    /// <summary>
    /// Holds the external data settings of one column, as read from the attributes of its schema
    /// XML.
    /// </summary>
    public class BDCField
    {
        public string SystemInstance { get; set; }
        public string EntityName { get; set; }
        public string RelatedField { get; set; }//relatedfield stores the ID
        public string BDCFieldName { get; set; }//BdcField stores the field to display
        public string[] RelatedLookupSPFieldNames { get; set; }
        public string[] RelatedLookupBDCFieldNames { get; set; }// store on schemaxml the internal names of the related fields
        public string EntityNamespace { get; set; }
        /// <summary>
        /// Starts the four core names as empty strings, while EntityNamespace and both name arrays
        /// stay null.
        /// </summary>
        public BDCField()
        {
            BDCFieldName = "";
            EntityName = "";
            RelatedField = "";
            SystemInstance = "";
        }

        public BDCField(SPField field)
        {
            // With no schema XML every property is left null, unlike the parameterless
            // constructor.
            if (string.IsNullOrEmpty(field.SchemaXml))
            {
                return;
            }
            var element = XElement.Parse(field.SchemaXml);
            if (element.Attribute("EntityName") != null)
                EntityName = element.Attribute("EntityName").Value;
            // This is checked after EntityName, so when both attributes exist the Entity attribute
            // wins.
            if (element.Attribute("Entity") != null)
                EntityName = element.Attribute("Entity").Value;
            if (element.Attribute("BdcField") != null)
                BDCFieldName = element.Attribute("BdcField").Value;
            if (element.Attribute("RelatedField") != null)
                RelatedField = element.Attribute("RelatedField").Value;
            if (element.Attribute("SystemInstance") != null)
                SystemInstance = element.Attribute("SystemInstance").Value;
            if (element.Attribute("EntityNamespace") != null)
                EntityNamespace = element.Attribute("EntityNamespace").Value;
            // encoded list of fieldnames, may be empty
            if (element.Attribute("SecondaryFieldWssNames") != null)
            {
                string fieldNames = element.Attribute("SecondaryFieldWssNames").Value ?? "";
                // The arrays stay null when the attribute is missing, and a present but empty
                // attribute is passed to the decoder as an empty string.
                RelatedLookupSPFieldNames = BDCSecondaryFieldNamesHelper.Decode(fieldNames);
            }

            if (element.Attribute("SecondaryFieldBdcNames") != null)
            {
                string fieldNames = element.Attribute("SecondaryFieldBdcNames").Value ?? "";
                RelatedLookupBDCFieldNames = BDCSecondaryFieldNamesHelper.Decode(fieldNames);
            }
        }

    }

    public static class BDCHelper
    {
        /// <summary>
        /// Loads every record of the entity, using the metadata catalog of the current service
        /// context. BDCApplication serves both as the LOB system name and as the key of its system
        /// instance. Errors are not thrown: the message comes back in ErrorMessage, with ListItems
        /// set to null.
        /// </summary>
        public static ListItemCollectionResult GetBDCData(string BDCApplication, string BDCEntity, string EntityNamespace)
        {
            try
            {
                Utils.Debug("GetBDCData: Getting Definition for entity " + BDCEntity + " (application/system instance: " + BDCApplication + "   namespace:" + EntityNamespace + ")");
                DatabaseBackedMetadataCatalog context = SPFarm.Local.Services.GetValue<BdcService>().GetDatabaseBackedMetadataCatalog(SPServiceContext.Current);
                var olab = context.GetLobSystem(BDCApplication);

                var lobSystemInstance = olab.GetLobSystemInstances().First().Value;
                olab.GetEntities();
                IEntity entityObj = context.GetEntity(EntityNamespace, BDCEntity);
                ILobSystemInstance lSysInst = entityObj.GetLobSystem().GetLobSystemInstances()[BDCApplication];
                if (entityObj == null)
                {
                    throw new Exception("No entity with name " + BDCEntity + " was found for system instance " + BDCApplication);
                }
                // The finder runs with the filters the model declares as its defaults.
                IFilterCollection filters = entityObj.GetDefaultFinderFilters();
                IEntityInstanceEnumerator ieInstance = entityObj.FindFiltered(filters, lSysInst);

                var bdcTable = entityObj.Catalog.Helper.CreateDataTable(ieInstance);

                List<ListItem> rows = new List<ListItem>();
                // identify identity field(s) (primary key)
                string identityField = "";
                Type identityFieldType = null;
                // Only the first identifier is used, so an entity with a composite key is encoded
                // with its first key part alone.
                if (entityObj.GetIdentifiers().Count > 0)
                {
                    identityField = entityObj.GetIdentifiers()[0].Name;
                    identityFieldType = entityObj.GetIdentifiers()[0].IdentifierType;
                }
                if (identityField == "")
                {
                    // no primary key on the bdc entity. we take the first field as ID
                    identityField = bdcTable.Columns[0].ColumnName;
                    // The type comes from the column so that Convert.ChangeType below can turn the
                    // string back into it.
                    identityFieldType = bdcTable.Columns[0].DataType;
                }
                foreach (DataRow row in bdcTable.Rows)
                {
                    ListItem li = new ListItem();
                    foreach (DataColumn col in bdcTable.Columns)
                    {
                        string value = "";
                        // Null and DBNull cells become empty strings, so every ListItem value is a
                        // string.
                        if (row[col.ColumnName] != null && row[col.ColumnName] != DBNull.Value)
                        {
                            value = row[col.ColumnName].ToString();
                        }
                        li.SetValue(col.ColumnName, value);
                        if (col.ColumnName == identityField)
                        {
                            // The string is converted back to the identifier type before encoding,
                            // so "42" in an Int32 key column becomes the int 42 and the encoded id
                            // carries a typed value. An empty value in a numeric key column makes
                            // ChangeType throw, which ends in the catch below.
                            li.SetValue("BdcIdentity", EntityInstanceIdEncoder.EncodeEntityInstanceId(new object[] { Convert.ChangeType(value, identityFieldType) }));
                        }
                    }
                    rows.Add(li);
                }
                return new ListItemCollectionResult() { ListItems = rows.ToArray(), ErrorMessage = "" };
            }
            catch (Exception ex)
            {
                Utils.Debug("GetBDCData Error : " + ex.Message);
                return new ListItemCollectionResult() { ListItems = null, ErrorMessage = ex.Message };
            }
        }

        /// <summary>
        /// Loads one external record by its identity values through a specific finder. Each method
        /// is checked through the method instance that shares the method's own name. Every one that
        /// is a SpecificFinder runs FindSpecific on the first system instance, so the last match
        /// wins, and null comes back when no method qualifies.
        /// </summary>
        private static IEntityInstance GetEntityInstance(string nameSpace, string entityName, object[] entityIdz)
        {
            IMetadataCatalog mdc = SPFarm.Local.Services.GetValue<BdcService>().GetDatabaseBackedMetadataCatalog(SPServiceContext.Current);
            Utils.Debug("BDC (GetEntityInstance): Getting entity " + entityName + " (namespace:" + nameSpace + ")");
            var entity = mdc.GetEntity(nameSpace, entityName);
            ILobSystemInstance lobSystemInstance = entity.GetLobSystem().GetLobSystemInstances().First().Value;
            Utils.Debug("BDC (GetEntityInstance): Lob System Instance: " + lobSystemInstance.Name);
            IEntityInstance entityInstance = null;
            foreach (var mtd in entity.GetMethods())
            {
                if (mtd.Value.GetMethodInstances()[mtd.Key].MethodInstanceType == MethodInstanceType.SpecificFinder)
                {
                    //a method is found
                    Utils.Debug("BDC (GetEntityInstance): Executing Finder Method " + mtd.Key);
                    Identity identity = new Identity(entityIdz);
                    entityInstance = entity.FindSpecific(identity, entity.GetLobSystem().GetLobSystemInstances().First().Value);
                }
            }
            return entityInstance;
        }

        /// <summary>
        /// Copies the external record that a business data column points to into the item: the
        /// column's display value and each of its secondary columns. It only sets values on
        /// listItem, and saving the item is left to the caller.
        /// </summary>
        public static void SetSecondaryFields(SPListItem listItem, SPBusinessDataField dataField)
        {
            Utils.Debug("Updating Secondary Business fields for column : " + dataField.InternalName);
            string[] relatedFieldNames = dataField.GetSecondaryFieldsNames();
            // The related field holds the encoded entity instance id, in the same form as the
            // BdcIdentity built by GetBDCData.
            string strBDCIdentity = (string)listItem[dataField.RelatedField];
            Utils.Debug("BDC: encoded id:  " + strBDCIdentity);
            if (string.IsNullOrEmpty(strBDCIdentity))
            {
                Utils.Debug("BDC: empty value. clearing all related lookup fields");
                foreach (string relatedFieldName in relatedFieldNames)
                {

                    // Secondary columns are found by display name, built from the column title, a
                    // colon, a space and the BDC field name, e.g. "Customer: City".
                    SPField relatedLookupField =
                        listItem.Fields[string.Format("{0}: {1}", dataField.Title, relatedFieldName)];
                    Utils.Debug("emptying " + relatedLookupField.InternalName);
                    listItem[relatedLookupField.Id] = null;
                }
                return;
            }
            var idz = EntityInstanceIdEncoder.DecodeEntityInstanceId(strBDCIdentity);
            Utils.Debug("BDC: getting entity instance");
            var entityInstance = GetEntityInstance(dataField.EntityNamespace, dataField.EntityName, idz);
            //didn't find the entity instance. aborting
            if (entityInstance == null)
            {
                Utils.Debug("external record not found. Encoded id : " + strBDCIdentity);
                // The item's current field values stay unchanged when the record is not found.
                return;
            }
            Utils.Debug("BDC: getting entity DataRow");
            var dataRow = entityInstance.EntityAsFormattedDataTable;

            //set the ID
            Utils.Debug(dataField.InternalName + ": " + dataRow.Rows[0][dataField.BdcFieldName].ToString());
            // The formatted table holds the single record in row 0, and BdcFieldName picks the
            // column whose value is shown in the field itself.
            listItem[dataField.Id] = dataRow.Rows[0][dataField.BdcFieldName].ToString();

            var method = entityInstance.Entity.GetMethodInstances(MethodInstanceType.SpecificFinder).First();
            //when a primary key has an \"autogenerated\" = false, the column name does not gets overriden by the LOB Property DisplayName
            foreach (var p in method.Value.GetReturnTypeDescriptor().GetChildTypeDescriptors().First().GetChildTypeDescriptors())
            {
                if (p.ContainsLocalizedDisplayName() && dataRow.Columns.Contains(p.Name))
                    dataRow.Columns[p.Name].ColumnName = p.GetLocalizedDisplayName();
            }
            foreach (string relatedFieldName in relatedFieldNames)
            {
                SPField relatedLookupField =
                    listItem.Fields[string.Format("{0}: {1}", dataField.Title, relatedFieldName)];
                Utils.Debug(relatedLookupField.InternalName + ": " + dataRow.Rows[0][relatedFieldName].ToString());
                // Values are stored as strings, whatever the type of the external column.
                listItem[relatedLookupField.Id] = dataRow.Rows[0][relatedFieldName].ToString();
            }
        }
    }
}
