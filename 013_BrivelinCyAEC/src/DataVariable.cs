/*
 * Resolves project text variables such as PROJECT_NAME or OWNER_TOWN to fields of the address data
 * objects stored in the document that the text variable arguments carry. The key prefix picks one
 * object (PROJECT the site, PLANNER the planner, OWNER the owner) and the suffix picks one field.
 * Any key or situation it cannot resolve is passed on to the base TextVariable.
 */
using Brivelin.CyCore.Text;
using Brivelin.CyGUI.Drawing;

namespace Brivelin.CyAEC
{
	internal class DataVariable : TextVariable
	{
		public DataVariable( string key, string variable )
			: base( key, variable )
		{
		}

		/// <summary>
		/// All three address objects are looked up up front, even though a given key uses only one
		/// of them.
		/// </summary>
		public override string GetValue( TextVariableArgs args )
		{
			ProjectOwnerAdressData projectOwner = null;
			ProjectPlannerAdressData projectPlanner = null;
			ProjectSiteAdressData projectSite = null;
			// Arguments that are not CoreTextVariableArgs, or that carry no document, leave all
			// three objects null, so every key ends in the base lookup.
			CoreTextVariableArgs textVarArgs = args as CoreTextVariableArgs;

			if ( textVarArgs != null )
			{
				if ( textVarArgs.Document != null )
				{
					projectOwner = textVarArgs.Document.DataObjects.GetTypedObject( typeof( ProjectOwnerAdressData ) ) as ProjectOwnerAdressData;
					projectPlanner = textVarArgs.Document.DataObjects.GetTypedObject( typeof( ProjectPlannerAdressData ) ) as ProjectPlannerAdressData;
					projectSite = textVarArgs.Document.DataObjects.GetTypedObject( typeof( ProjectSiteAdressData ) ) as ProjectSiteAdressData;
				}
			}

			// Keys are compared with string.Compare, which is case-sensitive, so "project_title"
			// matches nothing here. The suffixes map TITLE to Title, NAME to Name, STREET to
			// Street1, POSTCODE to Street2, TOWN to Town and REMARKS to Remarks.
			if ( string.Compare( this.internalKey, "PROJECT_TITLE" ) == 0 )
			{
				// When a key matches but its data object is missing, no value is returned here;
				// the call falls through to the base value.
				if ( projectSite != null )
				{
					return projectSite.Title;
				}
			}
			else
				if ( string.Compare( this.internalKey, "PROJECT_NAME" ) == 0 )
				{
					if ( projectSite != null )
					{
						return projectSite.Name;
					}
				}
				else
					if ( string.Compare( this.internalKey, "PROJECT_STREET" ) == 0 )
					{
						if ( projectSite != null )
						{
							return projectSite.Street1;
						}
					}
					else
						if ( string.Compare( this.internalKey, "PROJECT_POSTCODE" ) == 0 )
						{
							if ( projectSite != null )
							{
								return projectSite.Street2;
							}
						}
						else
							if ( string.Compare( this.internalKey, "PROJECT_TOWN" ) == 0 )
							{
								if ( projectSite != null )
								{
									return projectSite.Town;
								}
							}
							else
								if ( string.Compare( this.internalKey, "PROJECT_REMARKS" ) == 0 )
								{
									if ( projectSite != null )
									{
										return projectSite.Remarks;
									}
								}
								else
									if ( string.Compare( this.internalKey, "PLANNER_TITLE" ) == 0 )
									{
										// PLANNER_ keys read the planner address object.
										if ( projectPlanner != null )
										{
											return projectPlanner.Title;
										}
									}
									else
										if ( string.Compare( this.internalKey, "PLANNER_NAME" ) == 0 )
										{
											if ( projectPlanner != null )
											{
												return projectPlanner.Name;
											}
										}
										else
											if ( string.Compare( this.internalKey, "PLANNER_STREET" ) == 0 )
											{
												if ( projectPlanner != null )
												{
													return projectPlanner.Street1;
												}
											}
											else
												if ( string.Compare( this.internalKey, "PLANNER_POSTCODE" ) == 0 )
												{
													if ( projectPlanner != null )
													{
														return projectPlanner.Street2;
													}
												}
												else
													if ( string.Compare( this.internalKey, "PLANNER_TOWN" ) == 0 )
													{
														if ( projectPlanner != null )
														{
															return projectPlanner.Town;
														}
													}
													else
														if ( string.Compare( this.internalKey, "PLANNER_REMARKS" ) == 0 )
														{
															if ( projectPlanner != null )
															{
																return projectPlanner.Remarks;
															}
														}
														else
															if ( string.Compare( this.internalKey, "OWNER_TITLE" ) == 0 )
															{
																// OWNER_ keys read the owner address object.
																if ( projectOwner != null )
																{
																	return projectOwner.Title;
																}
															}
															else
																if ( string.Compare( this.internalKey, "OWNER_NAME" ) == 0 )
																{
																	if ( projectOwner != null )
																	{
																		return projectOwner.Name;
																	}
																}
																else
																	if ( string.Compare( this.internalKey, "OWNER_STREET" ) == 0 )
																	{
																		if ( projectOwner != null )
																		{
																			return projectOwner.Street1;
																		}
																	}
																	else
																		if ( string.Compare( this.internalKey, "OWNER_POSTCODE" ) == 0 )
																		{
																			if ( projectOwner != null )
																			{
																				return projectOwner.Street2;
																			}
																		}
																		else
																			if ( string.Compare( this.internalKey, "OWNER_TOWN" ) == 0 )
																			{
																				if ( projectOwner != null )
																				{
																					return projectOwner.Town;
																				}
																			}
																			else
																				if ( string.Compare( this.internalKey, "OWNER_REMARKS" ) == 0 )
																				{
																					if ( projectOwner != null )
																					{
																						return projectOwner.Remarks;
																					}
																				}

			// Reached for unknown keys and for known keys whose address object was not found. When
			// the object is found, its field is returned as it is, even if it is null or empty.
			return base.GetValue( args );
		}
	}
}
