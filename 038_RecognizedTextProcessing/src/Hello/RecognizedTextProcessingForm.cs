/*
 * A Windows Forms window that, on Go, creates the recognition engine, loads the Default profile
 * and recognizes the sample image Demo.tif. It then shows five counts: non-space symbols,
 * suspicious symbols, '^' symbols, words, and words not from the dictionary. goButton_Click runs
 * loadEngine, then processWithEngine (setupFREngine, then processImage), then unloadEngine.
 * processImage resets the counter fields and walks each page layout down through blocks, table
 * cells, paragraphs and characters, adding to those fields. At the end it copies the totals into
 * the labels.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.IO;
using FREngine;
using EngineLoader;

// This sample shows how to process recognition results by using Fine Reader engine: calculate statistics on recognized text, 
// including amounts of all words, non-dictionary words, all symbols, unrecognized symbols, and suspicious symbols.
namespace Hello
{
	public class RecognizedTextProcessingForm : System.Windows.Forms.Form
	{
    private System.Windows.Forms.Button goButton;
    private System.Windows.Forms.StatusBar statusBar;
    private System.Windows.Forms.TextBox textBox1;
    private System.Windows.Forms.Button exit;
    private System.Windows.Forms.Label labelUnrecognizedSymbols;
    private System.Windows.Forms.Label labelAllSymbols;
    private System.Windows.Forms.Label labelAllWords;
    private System.Windows.Forms.Label labelNotDictionaryWords;
    private System.Windows.Forms.GroupBox groupBox1;
    private System.Windows.Forms.Label labelSuspiciosSymbols;
    /// <summary>
    /// Running totals shared by the calculate methods; clearStatistics resets them before each run
    /// and only displayStatistics reads them.
    /// </summary>
    int suspiciousSymbolsCount;
    int unrecognizedSymbolsCount;
    int allSymbolsCount;
    int allWordsCount;
    int notDictionaryWordsCount;
    /// <summary>
    /// Set by loadEngine and cleared by unloadEngine after it is disposed.
    /// </summary>
    EngineLoader.EngineLoader engineLoader = null;
    

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public RecognizedTextProcessingForm()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
      this.goButton = new System.Windows.Forms.Button();
      this.statusBar = new System.Windows.Forms.StatusBar();
      this.textBox1 = new System.Windows.Forms.TextBox();
      this.exit = new System.Windows.Forms.Button();
      this.labelSuspiciosSymbols = new System.Windows.Forms.Label();
      this.labelUnrecognizedSymbols = new System.Windows.Forms.Label();
      this.labelAllSymbols = new System.Windows.Forms.Label();
      this.labelAllWords = new System.Windows.Forms.Label();
      this.labelNotDictionaryWords = new System.Windows.Forms.Label();
      this.groupBox1 = new System.Windows.Forms.GroupBox();
      this.groupBox1.SuspendLayout();
      this.SuspendLayout();
      // 
      // goButton
      // 
      this.goButton.Location = new System.Drawing.Point(193, 7);
      this.goButton.Name = "goButton";
      this.goButton.Size = new System.Drawing.Size(88, 28);
      this.goButton.TabIndex = 1;
      this.goButton.Text = "Go";
      this.goButton.Click += new System.EventHandler(this.goButton_Click);
      // 
      // statusBar
      // 
      this.statusBar.Location = new System.Drawing.Point(0, 223);
      this.statusBar.Name = "statusBar";
      this.statusBar.Size = new System.Drawing.Size(288, 22);
      this.statusBar.TabIndex = 8;
      // 
      // textBox1
      // 
      this.textBox1.BorderStyle = System.Windows.Forms.BorderStyle.None;
      this.textBox1.Location = new System.Drawing.Point(8, 8);
      this.textBox1.Multiline = true;
      this.textBox1.Name = "textBox1";
      this.textBox1.ReadOnly = true;
      this.textBox1.Size = new System.Drawing.Size(152, 56);
      this.textBox1.TabIndex = 9;
      this.textBox1.TabStop = false;
      this.textBox1.Text = "Click Go to\r\n 1. Open image file Demo.tif\r\n 2. Read it\r\n 3. Calculate statistics."
        ;
      // 
      // exit
      // 
      this.exit.Location = new System.Drawing.Point(193, 42);
      this.exit.Name = "exit";
      this.exit.Size = new System.Drawing.Size(87, 27);
      this.exit.TabIndex = 10;
      this.exit.Text = "Exit";
      this.exit.Click += new System.EventHandler(this.exit_Click);
      // 
      // labelSuspiciosSymbols
      // 
      this.labelSuspiciosSymbols.Location = new System.Drawing.Point(8, 39);
      this.labelSuspiciosSymbols.Name = "labelSuspiciosSymbols";
      this.labelSuspiciosSymbols.Size = new System.Drawing.Size(256, 24);
      this.labelSuspiciosSymbols.TabIndex = 11;
      this.labelSuspiciosSymbols.Text = "Suspicious symbols:";
      // 
      // labelUnrecognizedSymbols
      // 
      this.labelUnrecognizedSymbols.Location = new System.Drawing.Point(8, 63);
      this.labelUnrecognizedSymbols.Name = "labelUnrecognizedSymbols";
      this.labelUnrecognizedSymbols.Size = new System.Drawing.Size(256, 24);
      this.labelUnrecognizedSymbols.TabIndex = 12;
      this.labelUnrecognizedSymbols.Text = "Unrecognized symbols";
      // 
      // labelAllSymbols
      // 
      this.labelAllSymbols.Location = new System.Drawing.Point(8, 16);
      this.labelAllSymbols.Name = "labelAllSymbols";
      this.labelAllSymbols.Size = new System.Drawing.Size(248, 23);
      this.labelAllSymbols.TabIndex = 1;
      this.labelAllSymbols.Text = "All symbols";
      // 
      // labelAllWords
      // 
      this.labelAllWords.Location = new System.Drawing.Point(8, 87);
      this.labelAllWords.Name = "labelAllWords";
      this.labelAllWords.Size = new System.Drawing.Size(240, 23);
      this.labelAllWords.TabIndex = 0;
      this.labelAllWords.Text = "All words";
      // 
      // labelNotDictionaryWords
      // 
      this.labelNotDictionaryWords.Location = new System.Drawing.Point(8, 110);
      this.labelNotDictionaryWords.Name = "labelNotDictionaryWords";
      this.labelNotDictionaryWords.Size = new System.Drawing.Size(256, 24);
      this.labelNotDictionaryWords.TabIndex = 15;
      this.labelNotDictionaryWords.Text = "Non-dictionary words";
      // 
      // groupBox1
      // 
      this.groupBox1.Controls.Add(this.labelAllWords);
      this.groupBox1.Controls.Add(this.labelAllSymbols);
      this.groupBox1.Controls.Add(this.labelNotDictionaryWords);
      this.groupBox1.Controls.Add(this.labelSuspiciosSymbols);
      this.groupBox1.Controls.Add(this.labelUnrecognizedSymbols);
      this.groupBox1.Location = new System.Drawing.Point(8, 80);
      this.groupBox1.Name = "groupBox1";
      this.groupBox1.Size = new System.Drawing.Size(272, 136);
      this.groupBox1.TabIndex = 16;
      this.groupBox1.TabStop = false;
      this.groupBox1.Text = "Results:";
      // 
      // RecognizedTextProcessingForm
      // 
      this.AutoScale = false;
      this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
      this.ClientSize = new System.Drawing.Size(288, 245);
      this.Controls.Add(this.groupBox1);
      this.Controls.Add(this.exit);
      this.Controls.Add(this.textBox1);
      this.Controls.Add(this.statusBar);
      this.Controls.Add(this.goButton);
      this.Name = "RecognizedTextProcessingForm";
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
      this.Text = "RecognizedTextProcessing";
      this.groupBox1.ResumeLayout(false);
      this.ResumeLayout(false);

    }
		#endregion

		/// <summary>
		/// The main entry point for the application.
		/// </summary>
		[STAThread]
		static void Main() 
		{
			Application.Run(new RecognizedTextProcessingForm());
		}
		
		void displayMessage(string text)
		{
			statusBar.Text = text;
			// Update repaints at once because the whole run happens on the UI thread, so the
			// status text would otherwise appear only after the click handler returns.
			Update();
		}    

    void loadEngine()
    {
      // An existing loader is reused, so a second call creates no second engine.
      if (engineLoader == null)
        engineLoader = new EngineLoader.EngineLoader();
    }

    void loadProfile()
    {
      // Requires loadEngine to have succeeded, since engineLoader is used without a null check.
      engineLoader.Engine.LoadPredefinedProfile("Default");
    }

    void unloadEngine()
    {
      if (engineLoader != null)
      {
        engineLoader.Dispose();
        engineLoader = null;
      }
    }
    
    void setupFREngine()
    {                    
      displayMessage(@"Loading profile...");
      loadProfile();
  
      engineLoader.Engine.ParentWindow = this.Handle.ToInt32();
      engineLoader.Engine.ApplicationTitle = this.Text;      
    }

    void processImage()
    {
      // The document is closed in finally even when loading, recognition or counting fails; errors
      // here go to a message box and do not reach processWithEngine.
      FRDocument doc = engineLoader.Engine.CreateFRDocument();
      try
      {          
        // Load image
        displayMessage(@"Loading image...");
        string imageFileName = Path.Combine(FreConfig.GetSamplesFolder(), @"SampleImages\Demo.tif");
        doc.AddImageFile(imageFileName, null, null);
          
        // Recognize
        displayMessage(@"Recognizing...");
        doc.Process(null, null, null);

        // Calculate statistics
        displayMessage("Calculating statistics...");
        // The counters are zeroed before the page loop so each click reports only the current
        // document.
        clearStatistics();
        
        for (int i = 0; i < doc.Pages.Count; i++)
        {
          calculateStatisticsForLayout(doc.Pages[i].Layout);
        }
        displayStatistics();
      }
      catch (Exception exc)
      {
        MessageBox.Show(this, exc.Message, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
      }      
      finally
      {
        doc.Close();
      }
    }
    
    void processWithEngine()
    {             
      // Errors from profile loading or processing stop here, so goButton_Click still goes on to
      // unloadEngine.
      try
      {
        setupFREngine();
        processImage();
      }
      catch (Exception exc)
      {
        MessageBox.Show(this, exc.Message, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
      }
    }

		void goButton_Click(object sender, System.EventArgs e)
    {
      try
      {
        displayMessage(@"Initializing Engine...");  
        // If the engine cannot be created, the remaining steps are skipped and the catch reports
        // the error; engineLoader stays null, so nothing is left to unload.
        loadEngine();
        processWithEngine();
        displayMessage(@"Deinitializing Engine...");
        unloadEngine();
      }
      catch (Exception exc)
      {
        MessageBox.Show(this, exc.Message, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
      }
			// Runs after success and after any reported error, and leaves the status bar empty.
			displayMessage(@"");              
		}

		void exit_Click(object sender, System.EventArgs e)
		{
			Close();
		}

    void clearStatistics()
    {
      suspiciousSymbolsCount = unrecognizedSymbolsCount = allSymbolsCount = allWordsCount = notDictionaryWordsCount = 0;
    }

    void calculateStatisticsForLayout(Layout layout)
    {
      LayoutBlocks blocks = layout.Blocks;
      for (int i = 0; i < blocks.Count; i++)
      {
        calculateStatisticsForBlock(blocks[i]);
      }
    }

    void calculateStatisticsForBlock(IBlock block)
    {
      // Only text and table blocks are counted; every other block type adds nothing.
      if (block.Type == BlockTypeEnum.BT_Text)
      {
        calculateStatisticsForTextBlock(block.GetAsTextBlock());
      }
      else if (block.Type == BlockTypeEnum.BT_Table)
      {
        calculateStatisticsForTableBlock(block.GetAsTableBlock());
      }
    }

    void calculateStatisticsForTextBlock(TextBlock textBlockProperties)
    {
      calculateStatisticsForText(textBlockProperties.Text);
    }

    void calculateStatisticsForTableBlock(TableBlock tableBlockProperties)
    {
      for (int i = 0; i < tableBlockProperties.Cells.Count; i++)
      {
        // Each cell holds its own block, which goes back through calculateStatisticsForBlock, so
        // tables nested in cells are walked too.
        calculateStatisticsForBlock(tableBlockProperties.Cells[i].Block);
      }
    }

    void calculateStatisticsForText(Text text)
    {
      Paragraphs paragraphs = text.Paragraphs;
      for (int i = 0; i < paragraphs.Count; i++)
      {
        calculateStatisticsForParagraph(paragraphs[i]);
      }
    }

    void calculateStatisticsForParagraph(Paragraph paragraph)
    {
      calculateCharStatisticsForParagraph(paragraph);
      calculateWordStatisticsForParagraph(paragraph);
    }

    void calculateCharStatisticsForParagraph(Paragraph paragraph)
    {
      // Every character index is visited once, spaces included; the space check happens per
      // character.
      for (int i = 0; i < paragraph.Text.Length; i++)
      {
        calculateStatisticsForChar(paragraph, i);
      }
    }

    void calculateStatisticsForChar(Paragraph paragraph, int charIndex)
    {
      // A new CharParams is created and filled for each character, so a 200-character paragraph
      // makes 200 of them.
      CharParams param = engineLoader.Engine.CreateCharParams();
      paragraph.GetCharParams(charIndex, param);
      // The three checks are independent. For the text "a ^" where the engine marks '^'
      // suspicious, suspicious and unrecognized each rise by 1 and all symbols by 2, because the
      // space is skipped only for all symbols.
      if (param.IsSuspicious)
      {
        suspiciousSymbolsCount++;
      }
      if (isUnrecognizedSymbol(paragraph.Text[charIndex]))
      {
        unrecognizedSymbolsCount++;
      }
      if (paragraph.Text[charIndex] != ' ')
      {
        allSymbolsCount++;
      }
    }

    void calculateWordStatisticsForParagraph(Paragraph paragraph)
    {
      // Every word adds to allWordsCount, and those not from the dictionary also add to
      // notDictionaryWordsCount, so 10 words with 3 unknown add 10 and 3.
      allWordsCount += paragraph.Words.Count;
      
      for (int i = 0; i < paragraph.Words.Count; i++)
      {
        if (!paragraph.Words[i].IsWordFromDictionary)
        {
          notDictionaryWordsCount++;
        }
      }
    }

    bool isUnrecognizedSymbol(char symbol)
    {
      // Only '^' counts as unrecognized here.
      return symbol == '^';
    }

    void displayStatistics()
    {
      // The labels are overwritten with the totals; before the first run they show their
      // design-time captions.
      labelAllSymbols.Text = "All symbols: " + allSymbolsCount.ToString();
      labelSuspiciosSymbols.Text = "Suspicious symbols: " + suspiciousSymbolsCount.ToString();
      labelUnrecognizedSymbols.Text = "Unrecognized symbols: " + unrecognizedSymbolsCount.ToString();
      labelAllWords.Text = "All words: " + allWordsCount.ToString();
      labelNotDictionaryWords.Text = "Non-dictionary words: " + notDictionaryWordsCount.ToString();
    }
	}
}
