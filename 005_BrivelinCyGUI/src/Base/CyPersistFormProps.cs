namespace Brivelin.CyGUI.Base {
    using System;
    using System.Drawing;
    using System.Windows.Forms;
    using Brivelin.PrilaZo;
    using Brivelin.PrilaZo.Configuration;

    /// <summary>
    /// Tracks the position, size and state of a form and saves/restores them
    /// in the user configuration.
    /// </summary>
    public class CyPersistFormProps : ICyPersistFormProps {
        public enum PersistType {
            AllProps,         // Save/Restore everything
            PositionOnly      // Save/Restore position of form, not size/states
        };

        private Form parentForm;
        private CyFormProps formProps;

        private CyFormProps initialProps;
        private Rectangle clientRegion;

        // true allows the minimized state of the form to be saved
        private bool allowSaveMin;
        private bool storeInConfig;
        private string configPath;
        private PersistType persistType;

        public CyPersistFormProps(Form parentForm, PersistType persistence)
            : this(parentForm, persistence, null, Rectangle.Empty, false, string.Empty) {}

        public CyPersistFormProps(Form parentForm, PersistType persistence, CyFormProps initialFormProps, Rectangle clientRect)
            : this(parentForm, persistence, initialFormProps, clientRect, false, string.Empty) {}

        public CyPersistFormProps(Form parentForm, PersistType persistence, CyFormProps initialFormProps, Rectangle clientRect, bool storeInConfig, string configPath) {

            // Construct validation
            if (parentForm == null) {
                throw new BaseArgumentNullException("parentForm");
            }
            this.allowSaveMin = false;

            this.storeInConfig = storeInConfig;  
            this.configPath = configPath;
            this.persistType = persistence;

            // Create default FormProps
            this.formProps = new CyFormProps();

            // Save the initial properties and client rectangle
            this.initialProps = initialFormProps;
            this.clientRegion = clientRect;

            ParentForm = parentForm;
        }

        #region CyPersistFormProps Properties

        /// <summary>
        /// used if app's read user config and is attempting to update the values of FormProps
        /// </summary>
        public CyFormProps FormProps {
            get {
                return formProps;
            }
            // Location is always restored; size and window state only for AllProps. The state is
            // applied after the size so the normal bounds are set before a maximize.
            set {
                formProps.CopyValuesFrom(value);
                // Reset the parent forms dimensions
                parentForm.Location = new Point(formProps.NormalLeft, formProps.NormalTop);
                if (persistType == PersistType.AllProps) {
                    parentForm.Size = new Size(formProps.NormalWidth, formProps.NormalHeight);
                    parentForm.WindowState = (FormWindowState)formProps.WindowState;

                    if (value.WindowState == (int)FormWindowState.Maximized) {
                        parentForm.WindowState = (FormWindowState)value.WindowState;
                    }
                }
            }
        }

        /// <summary>
        /// The form that has this property array
        /// </summary>
        public Form ParentForm {
            get {
                return parentForm;
            }
            set {
                if (value == null) {
                    throw new BaseArgumentNullException("value");
                }
                parentForm = value;
                // Setting the form again adds the handlers a second time, so each event would then
                // be handled twice.
                parentForm.Resize += new System.EventHandler(PFormResize);
                parentForm.Move += new System.EventHandler(PFormMoveClosing);
                parentForm.Closing += new System.ComponentModel.CancelEventHandler(PFormClosing);
                parentForm.Load += new System.EventHandler(FormLoad);

                // Only normal-state bounds are taken as the normal position and size; a minimized
                // form records its iconized position instead.
                if (parentForm.WindowState == FormWindowState.Normal) {
                    formProps.NormalLeft = parentForm.Left;
                    formProps.NormalTop = parentForm.Top;
                    formProps.NormalWidth = parentForm.Width;
                    formProps.NormalHeight = parentForm.Height;
                } else if (parentForm.WindowState == FormWindowState.Minimized) {
                    // Initial state of Window is minimized
                    formProps.IconizedLeft = parentForm.Left;
                    formProps.IconizedTop = parentForm.Top;
                }
            }
        }

        /// <summary>
        /// True allows the minimized state of the form to be saved to the user
        /// configuration when the form is closed while minimized.  Otherwise a
        /// minimized state is saved as the normal state.
        /// </summary>
        public bool AllowSaveMinimized {
            set {
                allowSaveMin = value;
            }
        }

        /// <summary>
        /// Normal and iconized positions are kept apart so restoring from minimized does not use
        /// the taskbar icon position as the window position.
        /// </summary>
        private void PFormMoveClosing(object sender, System.EventArgs e) {
            if (parentForm.WindowState == FormWindowState.Normal) {
                // calculate the x,y position
                formProps.NormalLeft = parentForm.Left;
                formProps.NormalTop = parentForm.Top;
            } else if (parentForm.WindowState == FormWindowState.Minimized) {
                // the form is minimized
                formProps.IconizedLeft = parentForm.Left;
                formProps.IconizedTop = parentForm.Top;
            }

            formProps.WindowState = (int)parentForm.WindowState;
        }

        /// <summary>
        /// Size is recorded only in normal state, so maximizing or minimizing does not overwrite
        /// the size to restore to.
        /// </summary>
        private void PFormResize(object sender, EventArgs e) {
            if (parentForm.WindowState == FormWindowState.Normal) {
                // remember the normal size
                formProps.NormalWidth = parentForm.Width;
                formProps.NormalHeight = parentForm.Height;
            }
        }

        /// <summary>
        /// When the form is closing, write the tracked properties to the
        /// existing options of the user configuration and persist them.
        /// </summary>
        private void PFormClosing(object sender, System.ComponentModel.CancelEventArgs e) {
            if (storeInConfig) {
                // The category path is the framework config path plus either the given configPath
                // or, when empty, the full type name of the form raising the event.
                string fullCategoryName = CyConfigConstants.FrameworkConfigPath +
                                CyConfig.DefaultPathSeparator +
                                ((configPath == null || configPath.Length < 1) ? sender.GetType().FullName : configPath);

                CyConfigCategory formPropCategory = GlobalConfig.Categories[fullCategoryName, true];
                if (formPropCategory == null) {
                    return;
                }

                CyConfigOption formOption = formPropCategory.Options[CyConfigConstants.NormalLeft, true];
                if (formOption != null) {
                    // Only options that already hold a value are overwritten; an option without a
                    // value is left as it is.
                    if (formOption.Value != null) {
                        formOption.Value = formProps.NormalLeft;
                    }
                }
                formOption = formPropCategory.Options[CyConfigConstants.NormalTop, true];
                if (formOption != null && formOption.Value != null) {
                    formOption.Value = formProps.NormalTop;
                }

                if (persistType == PersistType.AllProps) {
                    formOption = formPropCategory.Options[CyConfigConstants.NormalWidth, true];
                    if (formOption != null) {
                        if (formOption.Value != null) {
                            formOption.Value = formProps.NormalWidth;
                        }
                    }
                    formOption = formPropCategory.Options[CyConfigConstants.NormalHeight, true];
                    if (formOption != null) {
                        if (formOption.Value != null) {
                            formOption.Value = formProps.NormalHeight;
                        }
                    }
                    formOption = formPropCategory.Options[CyConfigConstants.IconizedLeft, true];
                    if (formOption != null && formOption.Value != null) {
                        formOption.Value = formProps.IconizedLeft;
                    }
                    formOption = formPropCategory.Options[CyConfigConstants.IconizedTop, true];
                    if (formOption != null) {
                        if (formOption.Value != null) {
                            formOption.Value = formProps.IconizedTop;
                        }
                    }

                    // A form closed minimized is stored as normal unless AllowSaveMinimized was
                    // set, so it does not reopen as an icon.
                    if (allowSaveMin == false) {
                        // don't save the form's minimized state
                        if (formProps.WindowState == (int)FormWindowState.Minimized) {
                            formProps.WindowState = (int)FormWindowState.Normal;
                        }
                    }

                    formOption = formPropCategory.Options[CyConfigConstants.WindowState, true];
                    if (formOption != null) {
                        if (formOption.Value != null) {
                            formOption.Value = formProps.WindowState;
                        }
                    }
                }

                bool persisted = GlobalConfig.UserConfig.PersistChanges();
            }
        }

        /// <summary>
        /// When the form has loaded, read the persisted properties from the
        /// user configuration and apply them to the form.
        /// </summary>
        /// <remarks>
        /// If storing in the configuration is not desired, the initial
        /// properties (if any) are validated and applied instead.
        /// </remarks>
        private void FormLoad(object sender, System.EventArgs e) {
            if (storeInConfig) {
                CyFormProps props = new CyFormProps();

                string fullCategoryName = CyConfigConstants.FrameworkConfigPath +
                                CyConfig.DefaultPathSeparator +
                                ((configPath == null || configPath.Length < 1) ? sender.GetType().FullName : configPath);

                CyConfigCategory formPropCategory = GlobalConfig.Categories[fullCategoryName];
                if (formPropCategory == null) {
                    return;
                }

                // Stored values are cast straight to int, so an option holding another type throws
                // here.
                CyConfigOption formOption = formPropCategory.Options[CyConfigConstants.NormalLeft];
                if (formOption != null) {
                    if (formOption.Value != null) {
                        // calculate the x,y position
                        props.NormalLeft = (int)(formOption.Value);
                    }
                }
                formOption = formPropCategory.Options[CyConfigConstants.NormalTop];
                if (formOption != null && formOption.Value != null) {
                    props.NormalTop = (int)(formOption.Value);
                }

                formOption = formPropCategory.Options[CyConfigConstants.NormalWidth];
                if (formOption != null) {
                    if (formOption.Value != null) {
                        props.NormalWidth = (int)(formOption.Value);
                    }
                }
                formOption = formPropCategory.Options[CyConfigConstants.NormalHeight];
                if (formOption != null) {
                    if (formOption.Value != null) {
                        props.NormalHeight = (int)(formOption.Value);
                    }
                }
                formOption = formPropCategory.Options[CyConfigConstants.IconizedLeft];
                if (formOption != null && formOption.Value != null) {
                    props.IconizedLeft = (int)(formOption.Value);
                }
                formOption = formPropCategory.Options[CyConfigConstants.IconizedTop];
                if (formOption != null) {
                    if (formOption.Value != null) {
                        props.IconizedTop = (int)(formOption.Value);
                    }
                }

                formOption = formPropCategory.Options[CyConfigConstants.WindowState];
                if (formOption != null) {
                    if (formOption.Value != null) {
                        props.WindowState = (int)(formOption.Value);
                    }
                }

                // this assigns the values of props to the form
                FormProps = props;
                formProps.Validate(clientRegion);

                // reassign the validated values to the form
                FormProps = formProps;
            } else {
                // only use the initial properties if saving to the user
                // config is not desired
                if (initialProps != null) {
                    formProps.CopyValuesFrom(initialProps);
                    formProps.Validate(clientRegion);
                    FormProps = formProps;
                }
            }
        }
        #endregion
    }
}
